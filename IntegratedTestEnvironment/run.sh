#!/bin/bash
# Starts the launcher as a user would, on a fresh sample layout (sample-layout.sh): builds it and
# the stand-in program, serves the update server's stand-in on 127.0.0.1:8765 while it runs, and
# starts it from its own folder with MONO_IOMAP=all. Arguments go to the launcher (e.g. /u=<code>).
# Needs a display (xvfb-run -a bash IntegratedTestEnvironment/run.sh) and root (/usr/share, /msiexec.exe).
set -e
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/../stubs/StandInProgram/StandInProgram.vbproj" -v q -nologo >/dev/null
dotnet build "$here/src/IntegratedTestEnvironment.vbproj" -v q -nologo >/dev/null
out=$here/src/bin/Debug/net48
bash "$here/sample-layout.sh" "$out"
python3 -m http.server 8765 --bind 127.0.0.1 --directory "$out/../update-server" >/dev/null 2>&1 &
server=$!
trap 'kill $server 2>/dev/null' EXIT
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/8765) 2>/dev/null && break; sleep 0.2; done
cd "$out"
MONO_IOMAP=all mono IntegratedTestEnvironment.exe "$@"
