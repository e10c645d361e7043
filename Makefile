# Builds the stand-ins in stubs/ (board and serial-line library), then tests or runs the program.
PRELOAD = LD_PRELOAD=$(CURDIR)/stubs/serial-line.so

stubs: stubs/board stubs/serial-line.so

stubs/board: stubs/board.c
	gcc -O2 -Wall -o $@ $<

stubs/serial-line.so: stubs/serial-line.c
	gcc -O2 -Wall -shared -fPIC -o $@ $< -ldl

test: stubs
	$(PRELOAD) dotnet test tests

run: stubs
	dotnet build src
	stubs/board /dev/ttyUSB0 stubs/board.img & board=$$!; \
	$(PRELOAD) mono src/bin/Debug/net48/JOYSTICTWINEEPROMSET.exe; kill $$board

.PHONY: stubs test run
