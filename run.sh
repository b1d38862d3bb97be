#!/bin/bash
# The suite's one entry point on Linux (Mono). See README.md.
#   ./run.sh test [X.Tests ...]   build everything, then run every test project (or those named),
#                                 each against a fresh SQL Server stand-in and working folder
#   ./run.sh start <Program>      start a program (ZenvoNix, TortaRel, SYVABEXAdjustDsn, Syvabex,
#                                 SYVABEXAdjustDsnClient, ValmeRio, InstallaDataBaseSyvabex, AddKeys)
#   ./run.sh server               start the SQL Server stand-in if it is not running
#   ./run.sh build                build everything
# SUITE_SQL_PORT sets the stand-in's port (1433), SUITE_RUN the folder of the run's files (.run).
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=${SUITE_RUN:-$ROOT/.run}
PORT=${SUITE_SQL_PORT:-1433}
SERVER=127.0.0.1; [ "$PORT" = 1433 ] || SERVER=127.0.0.1,$PORT
XUNIT=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
mkdir -p "$RUN"
export MONO_IOMAP=all
# The suite is Italian: dates such as "31/12/2018" in its code are read in the Italian way.
export LANG=it_IT.UTF-8
# Mono's SqlClient makes an integrated login through gss-ntlmssp, which reads this user.
export NTLM_USER_FILE=$RUN/ntlm_user
[ -f "$NTLM_USER_FILE" ] || echo "WORKGROUP:suite:suite" > "$NTLM_USER_FILE"
# unixODBC's SQLConfigDataSource needs a setup library for the "SQL Server" driver that the
# programs name; the shim in stubs/native is that library.
export ODBCSYSINI=$RUN/odbc
mkdir -p "$ODBCSYSINI"
printf '[SQL Server]\nDescription = SQL Server stand-in (stubs/SqlServer)\nSetup = %s\n' "$ROOT/stubs/native/libwinapi.so" > "$ODBCSYSINI/odbcinst.ini"
touch "$ODBCSYSINI/odbc.ini"

build() {
    dotnet build "$ROOT/Suite.sln" -nologo -v q -clp:ErrorsOnly
    gcc -shared -fPIC -o "$ROOT/stubs/native/libwinapi.so" "$ROOT/stubs/native/winapi.c"
}

# Without a desktop the programs get a virtual screen with a window manager (Mono raises a form's
# Activated only when a window manager gives it the focus). The test run looks for it before each
# test project and starts it again when it has stopped.
display() {
    [ -n "$DISPLAY" ] && [ -z "$XVFB_UP" ] && return 0
    export DISPLAY=:${SUITE_DISPLAY:-77}
    xdpyinfo > /dev/null 2>&1 && XVFB_UP=1 && return 0
    [ -z "$XVFB_UP" ] || echo "the virtual screen $DISPLAY had stopped (see $RUN/xvfb.log): it starts again" >&2
    XVFB_UP=1
    (Xvfb "$DISPLAY" -screen 0 1280x1024x24 -nolisten tcp -noreset >> "$RUN/xvfb.log" 2>&1 &)
    for i in $(seq 1 50); do xdpyinfo > /dev/null 2>&1 && break; sleep 0.1; done
    (openbox > "$RUN/openbox.log" 2>&1 &)
    sleep 1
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
    printf 'Driver=SQL Server;Server=%s;UID=;PWD=;' "$SERVER" > "$c/IndirizzoServer.txt"
    printf 'Driver=SQL Server;Server=%s;UID=;PWD=;' "$SERVER" > "$c/IndirizzoServerLocal.txt"
    printf '%s' "$SERVER" > "$c/NomeServer.txt"
    printf '%s' "$SERVER" > "$c/NomeServerLocal.txt"
    cp -n "$ROOT"/ValmeRio/Files/* "$c/Files/"
    cp -n "$ROOT"/ValmeRio/Files/{npw,prireno}_locale_sql.mdb "$c/cogedati/"
    # 005's Creadblocale and 008's PrirenoLogon name the print databases with a capital too, as does
    # CaricaTrainingBak.
    for m in npw prireno; do
        ln -sfn ${m}_locale_sql.mdb "$c/Files/${m^}_locale_sql.mdb"; ln -sfn ${m}_locale_sql.mdb "$c/cogedati/${m^}_locale_sql.mdb"
    done
}

port_open() { (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null; }

# The stand-in runs in a working folder: BACKUP/RESTORE paths such as C:\Coge\Backup\x.bak land
# in that folder's C:/coge, where the programs see them too.
server() {
    local w=$1 data=$2
    [ -f "$ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe" ] || dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -nologo -v q -clp:ErrorsOnly
    mkdir -p "$data"
    cd "$w"
    nohup mono "$ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe" --port "$PORT" --data "$data" > "$data/server.log" 2>&1 &
    SERVER_PID=$!
    cd - > /dev/null
    for i in $(seq 1 100); do port_open && return 0; sleep 0.2; done
    echo "the SQL Server stand-in did not start; see $data/server.log" >&2; return 1
}

# On a server that holds no company yet, the programs have nothing to open: the start makes the
# company register (as 008's installer makes it) and one company, "Azienda Demo", whose tables are
# those of 007's schema builder (ValmeRio/Files/Azienda.sql), with its head office and, as
# CaricaTrainingBak registers a company, the print database npw_locale_sql.mdb.
demo() {
    cat > "$RUN/demo.csx" <<CSX
using System.Data.SqlClient;
var server = "Server=$SERVER;User Id=suite;Password=suite;Database=";
var master = new SqlConnection(server + "master"); master.Open();
var has = new SqlCommand("SELECT count(*) FROM sysdatabases WHERE name = 'CoGeDatiAzienda'", master).ExecuteScalar();
if (System.Convert.ToInt32(has) == 0) {
    new SqlCommand("CREATE DATABASE [CoGeDatiAzienda]", master).ExecuteNonQuery();
    var r = new SqlConnection(server + "CoGeDatiAzienda"); r.Open();
    new SqlCommand("CREATE TABLE [link_programma] ([id] [int] IDENTITY (1, 1) NOT NULL, [NomeAzienda] [varchar] (255) NULL, [Stringa_connessione_sql] [nvarchar] (255) NULL, [npw_access] [nvarchar] (255) NULL, [npw_sql] [nvarchar] (255) NULL, [wzzip] [nvarchar] (255) NULL, [wzunzip] [nvarchar] (50) NULL, [Nserver] [nvarchar] (250) NULL, [dbname] [nvarchar] (50) NULL, [nRoot] [nvarchar] (50) NULL, [Npassw] [nvarchar] (50) NULL, [ultimo] bit not null default '0', [nometerminale] [nvarchar] (255) NULL, [IndirizzoMdf] nvarchar(250) Null, [IndirizzoLdf] nvarchar(250) Null)", r).ExecuteNonQuery();
    new SqlCommand("CREATE TABLE link_programmaTerminale (idAutonumber int NOT NULL IDENTITY (1, 1), Nometerminale nvarchar(255) null, ultimo int not null default 0, Version int not null default 0)", r).ExecuteNonQuery();
    r.Close();
}
var reg = new SqlConnection(server + "CoGeDatiAzienda"); reg.Open();
if (System.Convert.ToInt32(new SqlCommand("SELECT count(*) FROM link_programma", reg).ExecuteScalar()) == 0) {
    new SqlCommand("CREATE DATABASE [CogeDatiDemo]", master).ExecuteNonQuery();
    var az = new SqlConnection(server + "CogeDatiDemo"); az.Open();
    foreach (var batch in System.Text.RegularExpressions.Regex.Split(System.IO.File.ReadAllText("$ROOT/ValmeRio/Files/Azienda.sql"), @"^GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline))
        if (batch.Trim().Length > 0) new SqlCommand(batch, az).ExecuteNonQuery();
    new SqlCommand("INSERT INTO sede (IdSede, Città, IdStato) VALUES (1, N'Roma', 1)", az).ExecuteNonQuery();
    var add = new SqlCommand("INSERT INTO link_programma (NomeAzienda, dbname, Nserver, npw_access, npw_sql) VALUES (@n, @d, @s, @m, @m)", reg);
    add.Parameters.AddWithValue("@n", "Azienda Demo"); add.Parameters.AddWithValue("@d", "CogeDatiDemo"); add.Parameters.AddWithValue("@s", "$SERVER"); add.Parameters.AddWithValue("@m", "npw_locale_sql.mdb");
    add.ExecuteNonQuery();
    System.Console.WriteLine("made the company Azienda Demo (CogeDatiDemo)");
}
CSX
    csharp -r:System.Data "$RUN/demo.csx"
}

program() {
    local exe
    exe=$(ls "$ROOT/$1"/src/bin/Debug/"$1".exe 2>/dev/null | head -1)
    [ -n "$exe" ] || { echo "no program $1 (build first: ./run.sh build)" >&2; exit 2; }
    echo "$exe"
}

# One test project against a fresh SQL Server stand-in and working folder.
test_project() {
    local dll=$1 w rc=0
    w=$RUN/tests/$(basename "$dll" .dll)
    rm -rf "$w"; layout "$w"
    server "$w" "$w/sqldata" || return 1
    # The runner works in the test's own folder: C: there is the working folder's.
    ln -sfn "$w/C:" "$(dirname "$dll")/C:"
    # The runner makes no app domain (Mono's unloading of one can hang it after the last test):
    # a copy of it runs from the test's folder with the test's config, and a hung run stops
    # at the time limit (ValmeRio.Tests alone takes ten minutes, and twenty-five or more on a slow machine).
    cp -n "$(dirname "$XUNIT")"/xunit.* "$(dirname "$dll")/"
    cp "$dll.config" "$(dirname "$dll")/xunit.console.exe.config" 2>/dev/null || true
    (cd "$w" && timeout -k 30 2700 mono "$(dirname "$dll")/xunit.console.exe" "$dll" -parallel none -noshadow -appdomains denied) || rc=$?
    kill "$SERVER_PID"; wait "$SERVER_PID" 2>/dev/null || true
    return $rc
}

case "$1" in
build) build ;;
server)
    layout "$RUN/work"
    port_open || server "$RUN/work" "$RUN/sqldata"
    ;;
start)
    exe=$(program "$2")
    layout "$RUN/work"
    port_open || server "$RUN/work" "$RUN/sqldata"
    [ "$2" = InstallaDataBaseSyvabex ] || demo
    display
    cd "$RUN/work"
    shift 2
    exec mono "$exe" "$@"
    ;;
test)
    build
    # A crash in native code ends the process at once (Mono's crash report can hang it).
    export MONO_DEBUG=no-gdb-backtrace
    if port_open; then echo "port $PORT is in use: stop that SQL Server stand-in first" >&2; exit 1; fi
    status=0
    for proj in $(grep -o 'tests\\[^"]*\.Tests\.[a-z]*proj' "$ROOT/Suite.sln" | tr '\\' /); do
        dll=$ROOT/$(dirname "$proj")/bin/Debug/$(basename "${proj%.*}").dll
        [ $# -le 1 ] || [[ " ${*:2} " == *" $(basename "$dll" .dll) "* ]] || continue
        display
        test_project "$dll" && continue
        rc=$?
        # libgdiplus now and then frees a font twice when a finalizer deletes it while a form draws
        # (SIGABRT in GdipDeleteFont): a project whose run a signal ended runs once more.
        case $rc in
        134|139) echo "$(basename "$dll" .dll): the runner ended on a signal ($rc): it runs once more" >&2
                 test_project "$dll" || status=1 ;;
        *) status=1 ;;
        esac
    done
    exit $status
    ;;
*) sed -n 2,10p "$0"; exit 2 ;;
esac
