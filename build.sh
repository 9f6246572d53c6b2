#!/usr/bin/env bash
# Builds everything (the win32 stand-ins with gcc, then FR.sln); `bash build.sh test` also runs
# all tests, under Xvfb when no DISPLAY is set.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Mono's X input method crashes now and then when forms run on several threads, as IxriMex's do.
export MONO_WINFORMS_XIM_STYLE=disabled
mkdir -p stubs/win32/bin
gcc -shared -fPIC -O2 -o stubs/win32/bin/libkernel32.so stubs/win32/kernel32.c
gcc -shared -fPIC -O2 -o stubs/win32/bin/libuser32.so stubs/win32/user32.c
dotnet build FR.sln
if [ "${1:-}" = test ]; then
    # One test project at a time: FRClient's tests start programs that look for each other.
    run=""
    [ -z "${DISPLAY:-}" ] && run="xvfb-run -a"
    status=0
    for t in AxAlveRel.Tests IxriMex.Tests FRClient.Tests; do
        timeout 900 $run dotnet test "$t" --no-build || status=1
    done
    exit $status
fi
