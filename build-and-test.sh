#!/usr/bin/env bash
# Builds every project and runs all tests under Mono; prints "N passed, N failed" and exits non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
XUNIT=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe

dotnet build src/SysAdmin/SysAdmin.csproj -nologo -v:q || exit 1
dotnet build src/RALNEZO/RALNEZO.csproj -nologo -v:q || exit 1
dotnet build tests/SysAdmin.Tests/SysAdmin.Tests.csproj -nologo -v:q || exit 1

mkdir -p run
passed=0; failed=0
for dll in tests/SysAdmin.Tests/bin/Debug/net48/SysAdmin.Tests.dll; do
  name=$(basename "$dll" .dll)
  mono "$XUNIT" "$dll" -xml "run/$name.xml" -noshadow
  if [ -f "run/$name.xml" ]; then
    read -r t f e <<<"$(python3 - "run/$name.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(a.get('total'), a.get('failed'), a.get('errors'))
PY
)"
    passed=$((passed + t - f)); failed=$((failed + f + e))
  else
    failed=$((failed + 1))
  fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
