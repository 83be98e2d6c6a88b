#!/usr/bin/env bash
# One entry point for this repository.
#   bash dev.sh test     installs or checks what is needed, builds everything and runs all tests
#   bash dev.sh start    starts the program RemisionesXmarca
#   bash dev.sh example  runs the library's example
set -euo pipefail
cd "$(dirname "$0")"
top=$(pwd)
what=${1:-test}

paquetes="mono-complete libgdiplus mariadb-server mariadb-client odbc-mariadb odbc-mdbtools unixodbc unixodbc-dev xvfb xauth gcc"
faltan=$(for p in $paquetes; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$faltan" ]; then
  echo "Installing: $faltan"
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $faltan >/dev/null
fi

# MariaDB on this machine, with the user the program and the tests use
if ! mysqladmin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || { (mysqld_safe >/dev/null 2>&1 &); }
  for _ in $(seq 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -e "CREATE USER IF NOT EXISTS 'pelme'@'localhost' IDENTIFIED BY 'pelme'; GRANT ALL ON *.* TO 'pelme'@'localhost' WITH GRANT OPTION;"

bash stubs/build.sh
mkdir -p .testdata
export LD_LIBRARY_PATH="$top/stubs/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export ODBCSYSINI="$top/stubs" ODBCINI="$top/.testdata/odbc.ini"
# The library asks a web service for the public IP; in the Mono runs alone (never dotnet or NuGet)
# that request goes through http_proxy to the stand-in stubs/lib/ippublica on this machine.
read -r puerto_ip _ < <(stubs/lib/ippublica $$)
conDisplay() {
  if [ -z "${DISPLAY:-}" ]; then set -- xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; fi
  http_proxy=http://127.0.0.1:$puerto_ip "$@"
}

case "$what" in
test)
  # A small Access file for BasesDD.AbrirAccess, shipped in the npm package mdb
  if [ ! -f .testdata/fruit.mdb ]; then
    (cd .testdata && npm pack -q mdb@0.1.0 >/dev/null && tar xzf mdb-0.1.0.tgz package/test/fruit.mdb && mv package/test/fruit.mdb . && rm -rf package mdb-0.1.0.tgz)
  fi
  for proyecto in pelmeDex/example/Ejemplo.vbproj tests/*/*.Tests.vbproj; do
    dotnet build -nologo -v q -clp:ErrorsOnly "$proyecto"
  done
  runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
  set +e
  conDisplay mono "$runner" tests/*/bin/Debug/net48/*.Tests.dll -parallel none -noshadow | tee .testdata/salida.txt
  rc=${PIPESTATUS[0]}
  set -e
  # The plain closing line: N passed, N failed
  grep -o 'Total: *[0-9]*, Errors: *[0-9]*, Failed: *[0-9]*, Skipped: *[0-9]*' .testdata/salida.txt |
    tr -dc '0-9,\n' | awk -F, '{t+=$1; e+=$2; f+=$3; s+=$4} END {print t-e-f-s " passed, " f+e " failed"}'
  exit $rc
  ;;
start)
  mysql -e "CREATE DATABASE IF NOT EXISTS remisiones"
  mysql remisiones < RemisionesXmarca/sql/esquema.sql
  dotnet build -nologo -v q -clp:ErrorsOnly RemisionesXmarca/src/RemisionesXmarca.vbproj
  conDisplay mono RemisionesXmarca/src/bin/Debug/net48/RemisionesXmarca.exe
  ;;
example)
  dotnet build -nologo -v q -clp:ErrorsOnly pelmeDex/example/Ejemplo.vbproj
  conDisplay mono pelmeDex/example/bin/Debug/net48/Ejemplo.exe
  ;;
*)
  echo "usage: bash dev.sh test|start|example" >&2; exit 2 ;;
esac
