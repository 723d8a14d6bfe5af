# make test: builds the program, the stand-ins and the tests into build/, then runs the tests.
# make start: builds, then starts the program against the sample site and selection.
export MONO_IOMAP := all
export QC_SITE := $(CURDIR)/stubs/site.xml
export RIT_SELECTION := $(CURDIR)/stubs/selection.xml
export SHELL32_ASSOC_GHP := $(CURDIR)/build/ResourceSelector.exe
XVFB := $(if $(DISPLAY),,xvfb-run -a)

build:
	dotnet build tests/QuickLinkTool.Tests.vbproj -o build
	dotnet build stubs/ResourceSelector/ResourceSelector.vbproj -o build
	gcc -shared -fPIC -Wall -o build/libshell32.so stubs/shell32/shell32.c

test: build
	$(XVFB) mono $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe build/QuickLinkTool.Tests.dll -parallel none -noshadow

start: build
	$(XVFB) mono build/QuickLinkTool.exe

.PHONY: build test start
