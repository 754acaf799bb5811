#!/usr/bin/env bash
# Builds the ODBC driver stand-in, the program and its tests, then runs the tests with the xunit
# console runner under Mono and Xvfb. Run from anywhere; exits non-zero when a step or a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
mkdir -p stubs/build TestResults
gcc -shared -fPIC -O2 -o stubs/build/libaccessodbc.so stubs/accessodbc.c \
    -Wl,--no-as-needed "/usr/lib/$(gcc -print-multiarch)/odbc/libsqlite3odbc.so" \
    -Wl,-rpath,"/usr/lib/$(gcc -print-multiarch)/odbc"
dotnet build tests/SeltaNia.Tests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
LANG=en_US.UTF-8 ODBCSYSINI="$PWD/stubs" MONO_IOMAP=all timeout 1200 xvfb-run -a mono "$runner" tests/out/Debug/net48/SeltaNia.Tests.dll \
    -noappdomain -noshadow -xml TestResults/results.xml || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("TestResults/results.xml").getroot().find("assembly")
print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $status
