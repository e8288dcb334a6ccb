# Builds the engine stand-in, PelreNex.SDK, Playout and their tests; `make test` runs every test,
# `make run` starts Playout.
NOW2SDK := stubs/now2sdk/now2sdk.dll
NUGET = $(shell dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
XUNIT = $(NUGET)xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
TESTS := tests/PelreNex.SDK.Tests/bin/Debug/net48/PelreNex.SDK.Tests.dll tests/Playout.Tests/bin/Debug/net48/Playout.Tests.dll

.PHONY: build test run

build: $(NOW2SDK)
	dotnet build tests/PelreNex.SDK.Tests/PelreNex.SDK.Tests.csproj
	dotnet build tests/Playout.Tests/Playout.Tests.vbproj

$(NOW2SDK): stubs/now2sdk/now2sdk.c
	gcc -shared -fPIC -O2 -Wall -o $@ $< -lavformat -lavcodec -lavutil -lm

test: build
	LD_LIBRARY_PATH=$(CURDIR)/stubs/now2sdk xvfb-run -a mono $(XUNIT) $(TESTS)

run: $(NOW2SDK)
	dotnet build src/Playout/Playout.vbproj
	LD_LIBRARY_PATH=stubs/now2sdk mono src/Playout/bin/Debug/net48/Playout.exe
