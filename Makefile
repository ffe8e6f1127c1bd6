# make: builds both programs, their tests and the stand-ins.
# make test: runs all tests, with the FTP stand-in started for them.
# make remoteverup / make controllerupdate: start the programs on the stand-ins (see README.md).
SHELL := /bin/bash
.SHELLFLAGS := -ec
.ONESHELL:
STUBS := $(CURDIR)/stubs/bin
XUNIT := $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
TYPE ?= FH
ARGS ?= /nowait
export MONO_IOMAP := all

build:
	mkdir -p $(STUBS)/fz
	gcc -shared -fPIC -o $(STUBS)/kernel32.so stubs/kernel32.c
	gcc -std=gnu11 -shared -fPIC -o $(STUBS)/fz/FZ-VBSupport.dll stubs/FZ-VBSupport.c
	gcc -shared -fPIC -o $(STUBS)/libpdh.so stubs/pdh.c
	gcc -shared -fPIC -o $(STUBS)/libshell32.so stubs/shell32.c
	[ -f $(STUBS)/fz/FZ-VBSupport.ini ] || cp stubs/FZ-VBSupport.ini $(STUBS)/fz/
	dotnet build stubs/cmd -o $(STUBS)/cmd
	dotnet build 002_RemoteVerup/tests
	dotnet build 001_ControllerUpdate/tests

test: build
	set -o pipefail
	tmp=$$(mktemp -d)
	printf 'Destination=127.0.0.1:2122 (FH)\nDataDir=Data\n' > $$tmp/FZ-VBSupport.ini
	/usr/bin/python3 stubs/ftpserver.py $$tmp/FZ-VBSupport.ini 2> $$tmp/ftp.log & server=$$!
	trap 'kill $$server' EXIT
	sleep 1
	STUBS=$(CURDIR)/stubs FTP_SETTINGS=$$tmp/FZ-VBSupport.ini ComSpec=$(STUBS)/cmd/cmd.exe \
	LD_LIBRARY_PATH=$(STUBS) MONO_REGISTRY_PATH=$$tmp/registry HOME=$$tmp \
	timeout 1200 xvfb-run -a env LD_PRELOAD=$(STUBS)/kernel32.so mono $(XUNIT) \
		002_RemoteVerup/tests/bin/Debug/net48/RemoteVerup.Tests.dll \
		001_ControllerUpdate/tests/bin/Debug/net48/ControllerUpdate.Tests.dll -noshadow -parallel none | tee $$tmp/results
	awk -F'[:,] *' '/Total:/ {t += $$2; f += $$4 + $$6; s += $$8} END {print t - f - s " passed, " f " failed, " s " skipped"}' $$tmp/results

remoteverup: build
	/usr/bin/python3 stubs/ftpserver.py $(STUBS)/fz/FZ-VBSupport.ini 2> $(STUBS)/ftp.log & server=$$!
	trap 'kill $$server' EXIT
	cd 002_RemoteVerup/src/bin/Debug/net48
	status=0
	LD_PRELOAD=$(STUBS)/kernel32.so mono RemoteVerup.exe $(STUBS)/fz || status=$$?
	echo "exit code: $$status"

controllerupdate: build
	cd 001_ControllerUpdate/src/bin/Debug/net48
	status=0
	ComSpec=$(STUBS)/cmd/cmd.exe CMD_LOG=$(STUBS)/cmd.log LD_LIBRARY_PATH=$(STUBS) MONO_REGISTRY_PATH=$(STUBS)/registry \
	mono ControllerUpdate.exe $(TYPE) $(ARGS) || status=$$?
	echo "exit code: $$status"

.PHONY: build test remoteverup controllerupdate
