# make build: the native stand-ins in stubs/ and every project of Programs.slnx.
# make test: build, then run every test project under Xvfb with the xunit console runner.
XUNIT = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
TESTS = 001_SignTool/tests/bin/Debug/net48/SignTool.Tests.dll \
	002_AlarmManager/tests/bin/Debug/net48/AlarmManager.Tests.dll
# GenialSiS keeps its files beside the program that runs it: its tests run from a copy of the
# runner in their own folder, where GenialSiS.exe and lang/ are.
GENIALSIS = 003_GenialSiS/tests/bin/Debug/net48/xunit.console.exe 003_GenialSiS/tests/bin/Debug/net48/GenialSiS.Tests.dll

build:
	gcc -shared -fPIC -o stubs/libcoredll.so stubs/coredll.c
	gcc -shared -fPIC -o stubs/libPocketOutlook.so stubs/PocketOutlook.c
	gcc -shared -fPIC -o stubs/libkernel32.so stubs/kernel32.c
	dotnet build Programs.slnx

# Each run has a HOME and a TMPDIR of its own: Mono keeps the file dialog's last folder and the
# emulated registry under HOME, and a dialog that opens in a folder gone since then hangs.
test: build
	home=$$(mktemp -d); \
	HOME=$$home TMPDIR=$$home MONO_IOMAP=all LD_LIBRARY_PATH=$(CURDIR)/stubs PATH=$(CURDIR)/stubs:$$PATH xvfb-run -a sh -c '\
	  mono $(XUNIT) $(TESTS) -parallel none -noshadow; first=$$?; \
	  mono $(GENIALSIS) -parallel none -noshadow && exit $$first'; \
	status=$$?; rm -rf $$home; exit $$status

.PHONY: build test
