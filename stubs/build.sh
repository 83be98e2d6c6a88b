#!/bin/bash
# Builds the native stand-ins for the Windows DLLs that pelmeDex declares, and
# the public-IP service's stand-in (ippublica), into stubs/lib/. Needs gcc,
# unixodbc-dev (odbcinst.h, libodbcinst.so) and libgdiplus. Run it again at
# any time: it rebuilds everything.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p lib

CFLAGS=(-shared -fPIC -O2 -Wall -Wextra)

# Debian's libgdiplus ships no header and no pkg-config cflags worth having;
# link it by its soname, as Mono loads it.
gcc "${CFLAGS[@]}" -o lib/libpelme_kernel32.so kernel32.c
gcc "${CFLAGS[@]}" -o lib/libpelme_user32.so user32.c
gcc "${CFLAGS[@]}" -o lib/libpelme_gdi32.so gdi32.c -l:libgdiplus.so.0
gcc "${CFLAGS[@]}" -o lib/libpelme_odbccp32.so odbccp32.c -lodbcinst
gcc -O2 -Wall -Wextra -o lib/ippublica ippublica.c

echo "stubs built in $(pwd)/lib"
