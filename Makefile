# make        builds the program, the Windows-DLL stand-in (stubs/) and the tests into build/
# make test   builds and runs the tests under Mono and Xvfb
# make run    builds and starts the program (under xvfb-run -a where there is no display)
OUT  := $(CURDIR)/build
MONO := env MONO_IOMAP=all mono --config $(CURDIR)/stubs/igo.config

all:
	dotnet build tests/IGOTests.vbproj -nologo -v q -o $(OUT)
	gcc -shared -fPIC -O2 -Wall -o $(OUT)/libigostub.so stubs/win32stub.c -lX11 -lpthread

# The tests run in a network namespace of their own with only loopback: the waiting copy binds to
# the host's first address, which there is 127.0.0.1, and no test traffic leaves this machine.
test: all
	cd $(OUT) && unshare -n sh -c 'ip link set lo up && "$$@"' sh xvfb-run -a -s "-screen 0 1024x768x24" $(MONO) IGOTests.exe

run: all
	cd $(OUT) && $(MONO) IGO.exe

.PHONY: all test run
