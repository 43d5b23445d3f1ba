# make build: the native stand-ins in stubs/ and every project of Programs.slnx.
# make test: build, then run every test project under Xvfb with the xunit console runner.
XUNIT = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
TESTS = 001_SignTool/tests/bin/Debug/net48/SignTool.Tests.dll

build:
	dotnet build Programs.slnx

test: build
	xvfb-run -a mono $(XUNIT) $(TESTS) -parallel none

.PHONY: build test
