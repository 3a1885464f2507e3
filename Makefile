# make test: builds both parts, the stand-ins in stubs/ and runs all tests.
# make start: builds and starts syroraSetup.exe here.
export MONO_IOMAP = all
export LD_LIBRARY_PATH := $(CURDIR)/stubs:$(LD_LIBRARY_PATH)
WINDOWS = $(CURDIR)/stubs/Windows

test:
	$(MAKE) -C stubs
	DISPLAY= stubs/desktop dotnet test syroraSetup.slnx

start:
	$(MAKE) -C stubs
	dotnet build syroraSetup/src
	mkdir -p $(WINDOWS)/system32 $(WINDOWS)/SysWOW64
	windir=$(WINDOWS) stubs/desktop mono syroraSetup/src/bin/Debug/net48/syroraSetup.exe
