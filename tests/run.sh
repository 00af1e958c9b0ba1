#!/usr/bin/env bash
# Builds the library, its stand-ins, the example and the tests, then runs the tests under Mono in
# a virtual X display, from the output folder where UserDefault.dll, .bin and the art lie.
set -e
cd "$(dirname "$0")/.."
dotnet build UserDefault.slnx -nologo -v q -clp:ErrorsOnly
cd tests/bin/Debug/net48
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" UserDefault.Tests.dll -noshadow -xml results.xml "$@" || status=$?
# The plain closing line: passed and failed counts of the run.
grep -o '<assembly [^>]*' results.xml | sed -E 's/.*passed="([0-9]+)" failed="([0-9]+)".*/\1 passed, \2 failed/'
exit $status
