#!/bin/bash
# The suite's one entry point on Linux (Mono). See README.md.
#   ./run.sh test                 build everything, start the SQL Server stand-in, run every test project
#   ./run.sh start <Program>      start a program (ZenvoNix, TortaRel, SYVABEXAdjustDsn, Syvabex,
#                                 SYVABEXAdjustDsnClient, ValmeRio, InstallaDataBaseSyvabex, AddKeys)
#   ./run.sh server               start the SQL Server stand-in (127.0.0.1:1433) if it is not running
#   ./run.sh build                build everything
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=${SUITE_RUN:-$ROOT/.run}
XUNIT=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
mkdir -p "$RUN"
export MONO_IOMAP=all
export NTLM_USER_FILE=$RUN/ntlm_user
[ -f "$NTLM_USER_FILE" ] || echo "SUITE:suite:suite" > "$NTLM_USER_FILE"

build() {
    dotnet build "$ROOT/Suite.sln" -nologo -v q -clp:ErrorsOnly
    if [ -f "$ROOT/stubs/native/winapi.c" ]; then
        gcc -shared -fPIC -o "$ROOT/stubs/native/libwinapi.so" "$ROOT/stubs/native/winapi.c"
    fi
}

port_open() { (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; }

server() {
    port_open && return 0
    [ -f "$ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe" ] || dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -nologo -v q -clp:ErrorsOnly
    mkdir -p "$RUN/sqldata"
    nohup mono "$ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe" --port 1433 --data "$RUN/sqldata" > "$RUN/sqlserver.log" 2>&1 &
    for i in $(seq 1 100); do port_open && return 0; sleep 0.2; done
    echo "the SQL Server stand-in did not start; see $RUN/sqlserver.log" >&2; return 1
}

# A working folder holding C:/coge as the programs' Windows paths expect it. Mono turns the
# backslashes of a path into slashes when a file is opened, but folds no case: the spellings
# the code uses are links to one folder.
layout() {
    local w=$1 c=$1/C:/coge
    mkdir -p "$c"/{Backup,Files,cogedati,sedi,Sedi2016,Sedi2019,Sedi2022,CogedatiHQ}
    ln -sfn coge "$w/C:/Coge"; ln -sfn coge "$w/C:/CoGe"; ln -sfn coge "$w/C:/COGE"
    ln -sfn cogedati "$c/CogeDati"; ln -sfn cogedati "$c/Cogedati"; ln -sfn cogedati "$c/CoGeDati"
    ln -sfn sedi "$c/Sedi"
    printf 'Driver=SQL Server;Server=127.0.0.1;UID=;PWD=;' > "$c/IndirizzoServer.txt"
    printf 'Driver=SQL Server;Server=127.0.0.1;UID=;PWD=;' > "$c/IndirizzoServerLocal.txt"
    printf '127.0.0.1' > "$c/NomeServer.txt"
    printf '127.0.0.1' > "$c/NomeServerLocal.txt"
    cp -n "$ROOT"/007_ValmeRio/Files/* "$c/Files/" 2>/dev/null || true
}

program() {
    local exe
    exe=$(ls "$ROOT"/0*/src/bin/Debug/"$1".exe 2>/dev/null | head -1)
    [ -n "$exe" ] || { echo "no program $1 (build first: ./run.sh build)" >&2; exit 2; }
    echo "$exe"
}

case "$1" in
build) build ;;
server) server ;;
start)
    exe=$(program "$2")
    server
    layout "$RUN/work"
    cp -f "$ROOT/stubs/native/libwinapi.so" "$(dirname "$exe")/" 2>/dev/null || true
    cd "$RUN/work"
    shift 2
    exec mono "$exe" "$@"
    ;;
test)
    build
    server
    rm -rf "$RUN/tests"; layout "$RUN/tests"
    status=0
    for dll in "$ROOT"/tests/*/bin/Debug/*.Tests.dll; do
        cp -f "$ROOT/stubs/native/libwinapi.so" "$(dirname "$dll")/" 2>/dev/null || true
        (cd "$RUN/tests" && xvfb-run -a -s "-screen 0 1280x1024x24" mono "$XUNIT" "$dll" -parallel none -noshadow) || status=1
    done
    exit $status
    ;;
*) sed -n 2,8p "$0"; exit 2 ;;
esac
