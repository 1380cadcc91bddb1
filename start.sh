#!/bin/bash
# Starts the program under Mono with its stand-ins: builds if needed, starts the SQL Server stand-in,
# writes the settings that point at this machine when they are missing, then runs the exe.
#   SQL_PORT (default 14330), SA_PASSWORD (default: the password the login screen proposes at the first run),
#   DATA_DIR (default ./data: the stand-in's databases), LIC_PORT (default 14340: the licence service stand-in),
#   SEFAZ_PORT (default 14350: the NF-e services' stand-in), SAT_DIR (default DATA_DIR/sat: the SAT device's stand-in)
set -e
cd "$(dirname "$0")"
ROOT=$PWD
export MONO_IOMAP=all
SQL_PORT=${SQL_PORT:-14330}
SA_PASSWORD=${SA_PASSWORD:-<DEFAULT_PASSWORD>}
DATA_DIR=${DATA_DIR:-$ROOT/data}
BIN=prjEstoqueNFE4/src/bin/Debug/net48
[ -f $BIN/prjEstoqueNFE4.exe ] || dotnet build prjEstoqueNFE4.sln -c Debug -nologo -v:q
[ -f stubs/SqlServer/bin/SqlServer.dll ] || dotnet build stubs/SqlServer/SqlServer.vbproj -c Release -nologo -v:q
[ -f stubs/Licenca/bin/Licenca.dll ] || dotnet build stubs/Licenca/Licenca.vbproj -c Release -nologo -v:q
mkdir -p "$DATA_DIR"
if ! (echo > /dev/tcp/127.0.0.1/$SQL_PORT) 2>/dev/null; then
  dotnet stubs/SqlServer/bin/SqlServer.dll --port $SQL_PORT --data "$DATA_DIR" --script "$ROOT/$BIN/Banco/CriaBase.sql" \
    --sa-password "$SA_PASSWORD" --log "$DATA_DIR/sqlserver.log" --script-db CEP="$ROOT/stubs/Cep/CriaCep.sql" >> "$DATA_DIR/sqlserver.out" 2>&1 &
  SQLPID=$!
  trap 'kill $SQLPID $SATPID $LICPID $SEFAZPID $SMTPPID 2>/dev/null' EXIT
  for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$SQL_PORT) 2>/dev/null && break; sleep 0.2; done
fi
# The SAT fiscal device's stand-in (for callers of NorreRen's gFunTransmiteSAT): answers the requests dropped in SAT_DIR,
# the folder the library's SAT "Path" setting names.
SAT_DIR=${SAT_DIR:-$DATA_DIR/sat}
[ -f stubs/SAT/bin/SAT.dll ] || dotnet build stubs/SAT/SAT.vbproj -c Release -nologo -v:q
dotnet stubs/SAT/bin/SAT.dll --dir "$SAT_DIR" >> "$DATA_DIR/sat.out" 2>&1 &
SATPID=$!
trap 'kill $SQLPID $SATPID $LICPID $SEFAZPID $SMTPPID 2>/dev/null' EXIT
# The tax authority's NF-e services (stubs/Sefaz): any path on SEFAZ_PORT answers; its state in DATA_DIR/sefaz.
SEFAZ_PORT=${SEFAZ_PORT:-14350}
[ -f stubs/Sefaz/bin/Sefaz.dll ] || dotnet build stubs/Sefaz/Sefaz.vbproj -c Release -nologo -v:q
if ! (echo > /dev/tcp/127.0.0.1/$SEFAZ_PORT) 2>/dev/null; then
  dotnet stubs/Sefaz/bin/Sefaz.dll --port $SEFAZ_PORT --data "$DATA_DIR/sefaz" --log "$DATA_DIR/sefaz.log" >> "$DATA_DIR/sefaz.out" 2>&1 &
  SEFAZPID=$!
  trap 'kill $SQLPID $SATPID $LICPID $SEFAZPID $SMTPPID 2>/dev/null' EXIT
  for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$SEFAZ_PORT) 2>/dev/null && break; sleep 0.2; done
fi
# NF-e: the signing certificate, the e-mail server (SMTP_PORT default 14325, its messages in DATA_DIR/mail) and the
# company's NF-e settings when missing (files in DATA_DIR/NFe)
SMTP_PORT=${SMTP_PORT:-14325} SMTP_DIR="$DATA_DIR/mail"
. .ci/nfe.sh
nfe_registro "$ROOT/$BIN" "$DATA_DIR/NFe"
# The printer of the jobs that print: CUPS with a cups-pdf queue PDF (the default when none is set), started when not running.
if [ -x /usr/sbin/cupsd ]; then
  cupsup() { LC_ALL=C lpstat -r 2>/dev/null | grep -q 'scheduler is running'; }
  cupsup || { /usr/sbin/cupsd; for i in $(seq 50); do cupsup && break; sleep 0.1; done; }
  lpstat -v PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
  LC_ALL=C lpstat -d 2>/dev/null | grep -q 'destination:' || lpadmin -d PDF
fi
INI=$BIN/prjEstoqueNFE4.ini
[ -f $INI ] || printf '[DataBase]\r\nServer=127.0.0.1,%s\r\nCatalogo=127.0.0.1,%s\r\n' $SQL_PORT $SQL_PORT > $INI
# The program writes TemCEP=0 when it finds no CEP database (as before the stand-in made one): it is tried again.
sed -i "/^TemCEP=0/d" $INI
# The licence/update web service: its stand-in (always refuses) on this machine, LIC_PORT.
LIC_PORT=${LIC_PORT:-14340}
if ! (echo > /dev/tcp/127.0.0.1/$LIC_PORT) 2>/dev/null; then
  dotnet stubs/Licenca/bin/Licenca.dll --port $LIC_PORT --log "$DATA_DIR/licenca.log" >> "$DATA_DIR/licenca.out" 2>&1 &
  LICPID=$!
  trap 'kill $SQLPID $SATPID $LICPID $SEFAZPID $SMTPPID 2>/dev/null' EXIT
  for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$LIC_PORT) 2>/dev/null && break; sleep 0.2; done
fi
LIC_URL=http://127.0.0.1:$LIC_PORT/webservice/validaempresa.asmx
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
# an existing .config (e.g. one of an earlier start) is pointed at the stand-in's port
sed -i "s#<value>[^<]*validaempresa.asmx</value>#<value>$LIC_URL</value>#g" $CFG
# the stand-ins started here end with the program
trap 'kill $SQLPID $SATPID $LICPID $SEFAZPID $SMTPPID 2>/dev/null' EXIT
cd $BIN
mono prjEstoqueNFE4.exe "$@"
