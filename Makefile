# Builds the grid library, the calculator, the stand-ins and both test suites; `make test` runs them,
# `make run` starts the calculator. Everything runs under Mono; tests under Xvfb on a 240x320 screen.
RUNNER  = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
APP     = 002_MxCalcSE/src/bin/Debug/net48
SCREEN  = 240x320x24
export MONO_IOMAP = all
export FONTCONFIG_FILE = $(CURDIR)/stubs/fonts/fonts.conf

.PHONY: build test run run-headless example
build:
	dotnet build tests/C1.Tests/C1.Tests.csproj
	dotnet build tests/MxCalcSE.Tests/MxCalcSE.Tests.vbproj
	gcc -shared -fPIC -o $(APP)/libcoredll.so stubs/coredll/coredll.c -lX11 && cp $(APP)/libcoredll.so tests/MxCalcSE.Tests/bin/Debug/net48/
	dotnet build 001_C1/example/Example.csproj

test: build
	rm -rf /tmp/mxcalc-home && mkdir -p /tmp/mxcalc-home
	# a fresh registry store: Mono keeps the current user's keys under $$HOME/.mono/registry
	HOME=/tmp/mxcalc-home MONO_REGISTRY_PATH=/tmp/mxcalc-home/registry xvfb-run -a -s "-screen 0 $(SCREEN)" \
		mono $(RUNNER) tests/C1.Tests/bin/Debug/net48/C1.Tests.dll \
		tests/MxCalcSE.Tests/bin/Debug/net48/MxCalcSE.Tests.dll -parallel none -noshadow

run: build
	cd $(APP) && mono MxCalcSE.exe

run-headless: build
	cd $(APP) && xvfb-run -a -s "-screen 0 $(SCREEN)" mono MxCalcSE.exe

example: build
	mono 001_C1/example/bin/Debug/net48/Example.exe
