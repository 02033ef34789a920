#!/usr/bin/env bash
# Builds the program and the tests, starts the SQL Server stand-in (MariaDB, database from db/) and
# the outside systems' stand-ins (SMTP, FTP, TMS),
# runs the tests under Mono, ends with "N passed, N failed". Installs mono and MariaDB if missing.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all DEBIAN_FRONTEND=noninteractive
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v mariadbd >/dev/null || need="$need mariadb-server"
if [ -n "$need" ]; then apt-get update -q && apt-get install -y -q $need || exit 1; fi
mkdir -p /tmp/lorsanix/config /tmp/lorsanix/etiquetas /tmp/lorsanix/packinglist /tmp/lorsanix/easywms /tmp/lorsanix/basculas /tmp/lorsanix/adjuntos /tmp/lorsanix/temp /tmp/lorsanix/tarifas /tmp/lorsanix/xml ../src/PDF
cp ../src/InterfazConfig.xml /tmp/lorsanix/config/InterfazConfig.xml
# A run starts from the data of db/: with no database running, the data an earlier run left is removed.
(echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null || (echo > /dev/tcp/127.0.0.1/3306) 2>/dev/null || rm -rf /tmp/lorsanix-mariadb
bash ../stubs/SqlServer/start.sh || exit 1
bash ../stubs/start-outside.sh || exit 1
dotnet build -nologo -v q LORSANIX.Tests.vbproj || exit 1
PKGS="${NUGET_PACKAGES:-$HOME/.nuget/packages}"
RUNNER="$PKGS/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mono "$RUNNER" bin/LORSANIX.Tests.dll -noshadow -xml bin/results.xml "$@"
rc=$?
if [ -f bin/results.xml ]; then
  python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse('bin/results.xml').getroot().find('assembly')
p = int(a.get('passed')); f = int(a.get('failed')) + int(a.get('errors', 0))
print(f"{p} passed, {f} failed")
PY
fi
exit $rc
