<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.previewPanel = New System.Windows.Forms.Panel()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnPlay = New System.Windows.Forms.Button()
        Me.playlist = New System.Windows.Forms.DataGridView()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.btnPause = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.File = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.duration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.resolution = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.playlist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'previewPanel
        '
        Me.previewPanel.BackColor = System.Drawing.Color.Black
        Me.previewPanel.Location = New System.Drawing.Point(12, 21)
        Me.previewPanel.Name = "previewPanel"
        Me.previewPanel.Size = New System.Drawing.Size(640, 360)
        Me.previewPanel.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(12, 387)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add File"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnPlay
        '
        Me.btnPlay.Location = New System.Drawing.Point(577, 387)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(75, 23)
        Me.btnPlay.TabIndex = 3
        Me.btnPlay.Text = "Play"
        Me.btnPlay.UseVisualStyleBackColor = True
        '
        'playlist
        '
        Me.playlist.AllowUserToAddRows = False
        Me.playlist.AllowUserToDeleteRows = False
        Me.playlist.AllowUserToResizeColumns = False
        Me.playlist.AllowUserToResizeRows = False
        Me.playlist.BackgroundColor = System.Drawing.SystemColors.Control
        Me.playlist.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.playlist.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.playlist.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.playlist.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.playlist.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.File, Me.duration, Me.resolution})
        Me.playlist.Location = New System.Drawing.Point(12, 416)
        Me.playlist.MultiSelect = False
        Me.playlist.Name = "playlist"
        Me.playlist.ReadOnly = True
        Me.playlist.RowHeadersVisible = False
        Me.playlist.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.playlist.ShowCellErrors = False
        Me.playlist.ShowCellToolTips = False
        Me.playlist.ShowEditingIcon = False
        Me.playlist.ShowRowErrors = False
        Me.playlist.Size = New System.Drawing.Size(640, 283)
        Me.playlist.TabIndex = 4
        '
        'lblTime
        '
        Me.lblTime.AutoSize = True
        Me.lblTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.lblTime.Location = New System.Drawing.Point(191, 384)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(120, 31)
        Me.lblTime.TabIndex = 5
        Me.lblTime.Text = "00:00:00"
        '
        'btnPause
        '
        Me.btnPause.Location = New System.Drawing.Point(496, 387)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(75, 23)
        Me.btnPause.TabIndex = 6
        Me.btnPause.Text = "Pause"
        Me.btnPause.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(415, 387)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 7
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'File
        '
        Me.File.HeaderText = "File"
        Me.File.Name = "File"
        Me.File.ReadOnly = True
        Me.File.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.File.Width = 350
        '
        'duration
        '
        Me.duration.HeaderText = "Duration"
        Me.duration.Name = "duration"
        Me.duration.ReadOnly = True
        Me.duration.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.duration.Width = 130
        '
        'resolution
        '
        Me.resolution.HeaderText = "Resolution"
        Me.resolution.Name = "resolution"
        Me.resolution.ReadOnly = True
        Me.resolution.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.resolution.Width = 150
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(664, 711)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnPause)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.playlist)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.previewPanel)
        Me.MaximumSize = New System.Drawing.Size(680, 750)
        Me.MinimumSize = New System.Drawing.Size(680, 750)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Playout"
        CType(Me.playlist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents previewPanel As Panel
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnPlay As Button
    Friend WithEvents playlist As DataGridView
    Friend WithEvents lblTime As Label
    Friend WithEvents btnPause As Button
    Friend WithEvents btnStop As Button
    Friend WithEvents File As DataGridViewTextBoxColumn
    Friend WithEvents duration As DataGridViewTextBoxColumn
    Friend WithEvents resolution As DataGridViewTextBoxColumn
End Class
