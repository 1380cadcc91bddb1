#!/bin/bash
# Starts the program under Mono with its stand-ins: builds if needed, starts the SQL Server stand-in,
# writes the settings that point at this machine when they are missing, then runs the exe.
#   SQL_PORT (default 14330), SA_PASSWORD (default: the password the login screen proposes at the first run),
#   DATA_DIR (default ./data: the stand-in's databases)
set -e
cd "$(dirname "$0")"
ROOT=$PWD
export MONO_IOMAP=all
SQL_PORT=${SQL_PORT:-14330}
SA_PASSWORD=${SA_PASSWORD:-<DEFAULT_PASSWORD>}
DATA_DIR=${DATA_DIR:-$ROOT/data}
BIN=002_prjEstoqueNFE4/src/bin/Debug/net48
[ -f $BIN/prjEstoqueNFE4.exe ] || dotnet build prjEstoqueNFE4.sln -c Debug -nologo -v:q
[ -f stubs/SqlServer/bin/SqlServer.dll ] || dotnet build stubs/SqlServer/SqlServer.vbproj -c Release -nologo -v:q
mkdir -p "$DATA_DIR"
if ! (echo > /dev/tcp/127.0.0.1/$SQL_PORT) 2>/dev/null; then
  dotnet stubs/SqlServer/bin/SqlServer.dll --port $SQL_PORT --data "$DATA_DIR" --script "$ROOT/$BIN/Banco/CriaBase.sql" \
    --sa-password "$SA_PASSWORD" --log "$DATA_DIR/sqlserver.log" --script-db CEP="$ROOT/stubs/Cep/CriaCep.sql" >> "$DATA_DIR/sqlserver.out" 2>&1 &
  SQLPID=$!
  trap 'kill $SQLPID 2>/dev/null' EXIT
  for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$SQL_PORT) 2>/dev/null && break; sleep 0.2; done
fi
# The printer of the jobs that print: CUPS with a cups-pdf queue PDF (the default when none is set), started when not running.
if [ -x /usr/sbin/cupsd ]; then
  cupsup() { LC_ALL=C lpstat -r 2>/dev/null | grep -q 'scheduler is running'; }
  cupsup || { /usr/sbin/cupsd; for i in $(seq 50); do cupsup && break; sleep 0.1; done; }
  lpstat -v PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
  LC_ALL=C lpstat -d 2>/dev/null | grep -q 'destination:' || lpadmin -d PDF
fi
INI=$BIN/prjEstoqueNFE4.ini
[ -f $INI ] || printf '[DataBase]\r\nServer=127.0.0.1,%s\r\nCatalogo=127.0.0.1,%s\r\n' $SQL_PORT $SQL_PORT > $INI
# The licence/update web service: pointed at this machine (LIC_URL), where nothing answers unless a stand-in is started.
LIC_URL=${LIC_URL:-http://127.0.0.1:1/webservice/validaempresa.asmx}
CFG=$BIN/prjEstoqueNFE4.exe.config
if ! grep -q validaempresa $CFG 2>/dev/null; then
  # the build writes the binding redirects into the .config; the two settings are added beside them
  [ -f $CFG ] || printf '<?xml version="1.0" encoding="utf-8"?>\n<configuration>\n</configuration>\n' > $CFG
  S='System.Configuration.ClientSettingsSection, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
  G='System.Configuration.ApplicationSettingsGroup, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
  SECTIONS="<configSections><sectionGroup name=\"applicationSettings\" type=\"$G\"><section name=\"prjEstoqueNFE4.My.MySettings\" type=\"$S\" requirePermission=\"false\" /><section name=\"NorreRen.My.MySettings\" type=\"$S\" requirePermission=\"false\" /></sectionGroup></configSections>"
  SETTINGS="<applicationSettings><prjEstoqueNFE4.My.MySettings><setting name=\"prjEstoqueNFE4_br_com_sydevik_www2_validaempresa\" serializeAs=\"String\"><value>$LIC_URL</value></setting></prjEstoqueNFE4.My.MySettings><NorreRen.My.MySettings><setting name=\"NorreRen_br_com_sydevik_www2_validaempresa\" serializeAs=\"String\"><value>$LIC_URL</value></setting></NorreRen.My.MySettings></applicationSettings>"
  awk -v a="$SECTIONS" -v b="$SETTINGS" '/<configuration>/{print; print a; next} /<\/configuration>/{print b} {print}' $CFG > $CFG.new && mv $CFG.new $CFG
fi
cd $BIN
mono prjEstoqueNFE4.exe "$@"
