# Baut Zalvetix mit den Stand-ins und den Tests; "make test" führt die Tests aus, "make run" startet
# das Programm.
export LANG := de_DE.UTF-8
export MONO_IOMAP := all
PAKETE := $(shell dotnet nuget locals global-packages --list | sed 's/^global-packages: //')

build:
	gcc -shared -fPIC -O2 -Wall -o stubs/NivFG/libNivFG.so stubs/NivFG/nivfg.c -lm
	dotnet build tests/Zalvetix.Tests.vbproj

test: build
	xvfb-run -a mono $(PAKETE)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
		tests/bin/Debug/net48/Zalvetix.Tests.dll -parallel none -noshadow

run: build
	cd src/bin/Debug/net48 && mono Zalvetix.exe

.PHONY: build test run
