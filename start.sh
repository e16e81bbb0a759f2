#!/bin/bash
# Starts the WELROLOR X5 Datensicherungsassistent on this Linux machine under Mono, with
# stand-ins for what Windows and X5 would provide. Arguments go to the program:
#   ./start.sh                       backup wizard
#   ./start.sh /restore              restore
#   ./start.sh /reg                  registry browser
#   ./start.sh /verbose config=FILE.buj   (or just FILE.buj) unattended backup
# Its state (registry, common folders, X5 stand-in installation, shares) lives in $X5_STATE
# (default ~/.x5assistent); logs go to "$X5_STATE/Gemeinsame Dokumente/WELROLOR/Log/Dasi".
set -e
ROOT="$(cd "$(dirname "$0")" && pwd)"
STATE="${X5_STATE:-$HOME/.x5assistent}"
OUT="$ROOT/WELROLOR.Datensicherungsassistent/bin/Debug/net48"

# The program, and the X5 stand-in (stubs/X5), which CreateObject finds in the program's folder.
dotnet build -nologo -v q "$ROOT/WELROLOR.Datensicherungsassistent/WELROLORDatensicherungsassistent.vbproj" >/dev/null
dotnet build -nologo -v q "$ROOT/stubs/X5/X5Stub.vbproj" >/dev/null
cp "$ROOT/stubs/X5/bin/Debug/net48/X5Stub.dll" "$OUT/"

# What Windows holds: the all-users documents folder (HKLM Shell Folders "Common Documents" in
# Mono's registry) and the common program files folder (environment variable CommonProgramFiles).
DOCS="$STATE/Gemeinsame Dokumente"
export MONO_REGISTRY_PATH="$STATE/registry"
export CommonProgramFiles="$STATE/Gemeinsame Dateien"
KEY="$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows/currentversion/explorer/shell folders"
mkdir -p "$DOCS/WELROLOR" "$CommonProgramFiles" "$KEY"
[ -f "$KEY/values.xml" ] || printf '<values>\n<value name="Common Documents"\ntype="string">%s</value>\n</values>\n' "$DOCS" > "$KEY/values.xml"

# X5 stand-in installation (see stubs/X5/README.md): login sa / X5geheim, client "Muster GmbH"
# on the local server with its documents folder.
export X5_STUB_DIR="$STATE/X5"
if [ ! -f "$X5_STUB_DIR/X5.xml" ]; then
  mkdir -p "$X5_STUB_DIR/MSSQL/DATA" "$X5_STUB_DIR/MSSQL/backup" "$X5_STUB_DIR/Belege/Muster"
  echo '<Database />' > "$X5_STUB_DIR/MSSQL/DATA/master.mdf"
  echo "<Database><Table Name=\"Mandanten\"><Row Objektpfad01=\"$X5_STUB_DIR/Belege/Muster\" /></Table></Database>" > "$X5_STUB_DIR/MSSQL/DATA/X5_Muster GmbH.mdf"
  cat > "$X5_STUB_DIR/X5.xml" <<XML
<X5 BackupPath="">
  <Login User="sa" Password="X5geheim" />
  <Mandant App="PP32" ID="1" MandantenName="Muster GmbH" DBName="X5_Muster GmbH" DBServerName="localhost\SQLEXPRESS" DBUser="sa" DBPassword="X5geheim" DBPath="$X5_STUB_DIR/MSSQL/DATA/X5_Muster GmbH.mdf" />
</X5>
XML
fi

# Windows' "net" command (shares, drive mappings) and the CD/DVD recorders (one folder each).
export PATH="$ROOT/stubs/net:$PATH" NET_STUB_STATE="$STATE/net.state" MCDB_RECORDERS="$STATE/Recorder"
mkdir -p "$MCDB_RECORDERS"

# As root: the host names the code names reach this machine, and the FTP server (vsftpd on
# 127.0.0.1:21, user x5ftp / x5ftp-Test1) runs.
if [ "$(id -u)" = 0 ]; then
  for h in faq.example backup3.datentresor.example vault1.example vault2.example; do
    grep -q "[[:space:]]$h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts
  done
  "$ROOT/.ci/ftp/start.sh" || echo "FTP server not started (apt-get install -y vsftpd)" >&2
fi

# The caller's current folder stays, so a job file may be named relative to it.
export MONO_IOMAP=all LANG=de_DE.UTF-8
if [ -n "$DISPLAY" ]; then
  exec mono "$OUT/WELROLORDatensicherungsassistent.exe" "$@"
else
  exec xvfb-run -a mono "$OUT/WELROLORDatensicherungsassistent.exe" "$@"
fi
