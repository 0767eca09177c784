# Baut Zalvetix mit den Stand-ins und den Tests; "make test" führt die Tests aus, "make run" startet
# das Programm.
export LANG := de_DE.UTF-8
export MONO_IOMAP := all
PAKETE := $(shell dotnet nuget locals global-packages --list | sed 's/^global-packages: //')

build:
	gcc -shared -fPIC -O2 -Wall -o stubs/NivFG/libNivFG.so stubs/NivFG/nivfg.c -lm
	dotnet build tests/Zalvetix.Tests.vbproj

# The runner is copied beside Zalvetix.exe, so that Application.StartupPath is the program's
# folder, as when Zalvetix is started.
test: build
	cp $(PAKETE)/xunit.runner.console/2.9.3/tools/net48/xunit.* tests/bin/Debug/net48/
	cd tests/bin/Debug/net48 && xvfb-run -a mono xunit.console.exe Zalvetix.Tests.dll -parallel none -noshadow

run: build
	cd src/bin/Debug/net48 && mono Zalvetix.exe

.PHONY: build test run
