#!/usr/bin/env bash
# Builds every project, starts the program (SQL Server stand-in, FastCGI server, nginx) on a fresh database under
# run/test, runs all tests under Mono, stops the program, prints "N passed, N failed"; non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
. ./settings.env
export WELNONO_SQL="Data Source=127.0.0.1,$SQL_PORT;Initial Catalog=WELNONO;User ID=sa;Password=sa"
export WELNONO_URL="http://127.0.0.1:$HTTP_PORT"
XUNIT=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
build() { dotnet build "$@" -nologo -v:q -clp:ErrorsOnly || exit 1; }

build stubs/SqlServerStandIn -o stubs/SqlServerStandIn/bin
build src/App.vbproj
build src/Example/Example.csproj
build tests/SysAdmin.Tests/SysAdmin.Tests.csproj
build tests/App.Tests/App.Tests.vbproj
for out in src/Example/bin/Debug/net48 tests/SysAdmin.Tests/bin/Debug/net48; do
  gcc -shared -fPIC -o "$out/libkernel32.so" stubs/kernel32/kernel32.c || exit 1
done

export RUN=$PWD/run/test
rm -rf "$RUN"
./start.sh || exit 1
trap './stop.sh' EXIT

passed=0; failed=0
for dll in tests/SysAdmin.Tests/bin/Debug/net48/SysAdmin.Tests.dll tests/App.Tests/bin/Debug/net48/App.Tests.dll; do
  name=$(basename "$dll" .dll)
  (cd "$(dirname "$dll")" && mono "$XUNIT" "$name.dll" -xml "$RUN/$name.xml" -noshadow -noappdomain)
  counts=$(python3 - "$RUN/$name.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find('assembly')
    print(int(a.get('total')) - int(a.get('failed')) - int(a.get('skipped')), int(a.get('failed')) + int(a.get('errors')))
except Exception:
    print(0, 1)
PY
)
  read -r p f <<<"$counts"
  passed=$((passed + p)); failed=$((failed + f))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
