#!/usr/bin/env bash
# Builds the program with its stand-ins and runs it under Mono and Xvfb.
#   ./run.sh test    builds everything and runs the tests (last line: "N passed, N failed")
#   ./run.sh start   starts the stub archive server and the program
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD

mkdir -p stubs/native/lib
gcc -shared -fPIC -o stubs/native/lib/libuser32.so stubs/native/user32.c
gcc -shared -fPIC -o stubs/native/lib/libshell32.so stubs/native/shell32.c
export LD_LIBRARY_PATH="$root/stubs/native/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"

pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    pids+=($!)
    export DISPLAY=:99
    sleep 1
fi

case "${1:-}" in
test)
    dotnet build -nologo -v q tests/digiCentralArchiveSync.Tests/digiCentralArchiveSync.Tests.vbproj
    out=tests/digiCentralArchiveSync.Tests/bin/Debug/net48
    runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe
    # The tests keep their settings, archive folders and certificates in a HOME of their own.
    export HOME=$(mktemp -d)
    status=0
    mono "$runner" --inprocess --noresult "$out/digiCentralArchiveSync.Tests.dll" | tee "$HOME/console.txt" || status=$?
    sed -n 's/^ *Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' "$HOME/console.txt"
    exit $status
    ;;
start)
    dotnet build -nologo -v q src/digiCentralArchiveSync.vbproj
    dotnet build -nologo -v q stubs/ArchiveServer/ArchiveServer.vbproj
    folder=${ARCHIVE_FOLDER:-$HOME/ArchiveServer}
    mkdir -p "$folder"
    mono stubs/ArchiveServer/bin/Debug/net48/ArchiveServer.exe --account "${ARCHIVE_ACCOUNT:-1000}" \
        --user "${ARCHIVE_USER:-demo}" --password "${ARCHIVE_PASSWORD:-demo}" --folder "$folder" &
    pids+=($!)
    mono src/bin/Debug/net48/digiCentralArchiveSync.exe
    ;;
*)
    echo "usage: $0 test|start" >&2
    exit 2
    ;;
esac
