#!/bin/bash
# Runs the command given with the stand-ins of stubs/: builds them, starts the servers'
# stand-in, points the program at it (http_proxy) and at libuser32.so, and stops it after.
set -e
stubs="$(cd "$(dirname "$0")" && pwd)"
dotnet build -v q -nologo "$stubs/Stubs.vbproj"
gcc -shared -fPIC -o "$stubs/bin/libuser32.so" "$stubs/user32.c"
mono "$stubs/bin/Debug/net48/Stubs.exe" &
trap "kill $!" EXIT
until (: < /dev/tcp/127.0.0.1/14330) 2>/dev/null; do kill -0 $!; sleep 0.5; done
http_proxy=http://127.0.0.1:8089 no_proxy=api.nuget.org LD_LIBRARY_PATH="$stubs/bin" "$@"
