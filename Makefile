# make build: the native stand-ins in stubs/ and every project of Programs.slnx.
# make test: build, then run every test project under Xvfb with the xunit console runner.
XUNIT = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
TESTS = 001_SignTool/tests/bin/Debug/net48/SignTool.Tests.dll \
	002_AlarmManager/tests/bin/Debug/net48/AlarmManager.Tests.dll

build:
	gcc -shared -fPIC -o stubs/libcoredll.so stubs/coredll.c
	gcc -shared -fPIC -o stubs/libPocketOutlook.so stubs/PocketOutlook.c
	gcc -shared -fPIC -o stubs/libkernel32.so stubs/kernel32.c
	dotnet build Programs.slnx

test: build
	MONO_IOMAP=all LD_LIBRARY_PATH=$(CURDIR)/stubs xvfb-run -a mono $(XUNIT) $(TESTS) -parallel none -noshadow

.PHONY: build test
