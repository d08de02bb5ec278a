# Builds the panel (src/), the stand-in for the card's driver (stubs/) and the tests (tests/).
NUGET_PACKAGES ?= $(HOME)/.nuget/packages

stubs/libPCI8302.so: stubs/PCI8302.c
	gcc -Wall -shared -fPIC -o $@ $<

test: stubs/libPCI8302.so
	dotnet build tests/Tests.vbproj
	LD_LIBRARY_PATH=$(CURDIR)/stubs timeout 300 xvfb-run -a mono $(NUGET_PACKAGES)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe tests/bin/Debug/net48/Tests.dll

run: stubs/libPCI8302.so
	dotnet build src/Sys.vbproj
	LD_LIBRARY_PATH=$(CURDIR)/stubs mono src/bin/Debug/net48/Sys.exe

.PHONY: test run
