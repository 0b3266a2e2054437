#!/usr/bin/env bash
# Builds GnrIfo and its stand-ins, starts the SQL Server stand-in (127.0.0.1,14330, login
# gnrifo / gnrifo, database $GNRIFO_DAT/Lat.db, made with a few rows if missing) and the web
# receiver stand-in (http://127.0.0.1:8088/, packages into $GNRIFO_DAT/Rcp), then the program on
# the current DISPLAY. Arguments go to the program, such as /I.
set -e
cd "$(dirname "$0")"
DAT=${GNRIFO_DAT:-$HOME/GnrIfoDat}
for P in src/GnrIfo.vbproj stubs/SqlSvr/SqlSvr.vbproj stubs/WebRcp/WebRcp.vbproj; do
  dotnet build "$P" -c Release -nologo -v q
done
mkdir -p "$DAT"
if [ ! -f "$DAT/Lat.db" ]; then
  # Branches S01 and S02, yesterday and a month ago.
  sqlite3 "$DAT/Lat.db" < stubs/SqlSvr/Lat.sql
  sqlite3 "$DAT/Lat.db" "
    INSERT INTO GE_EncCDV VALUES ('CDV-1','S01',strftime('%Y%m%d','now','-1 day'),strftime('%Y%m','now','-1 day'),1250.40),
      ('CDV-2','S02',strftime('%Y%m%d','now','-1 day'),strftime('%Y%m','now','-1 day'),80),
      ('CDV-3','S01',strftime('%Y%m%d','now','-1 month'),strftime('%Y%m','now','-1 month'),310.15);
    INSERT INTO GE_EncCFA VALUES ('CFA-1','S01',strftime('%Y%m%d','now','-1 day'),strftime('%Y%m','now','-1 day'),-42.5);
    INSERT INTO GE_AsoDoc VALUES ('CDV-1','CFA-1');
    INSERT INTO GE_ImtXDoc VALUES ('CDV-1','IVA',172.47);
    INSERT INTO GE_Imprf VALUES ('IVA','Impuesto al valor agregado',16,1,1), ('ISR','Retención',10,2,0);"
fi
mono stubs/SqlSvr/bin/Release/net48/SqlSvr.exe 14330 "$DAT/Lat.db" gnrifo gnrifo & SQL=$!
mono stubs/WebRcp/bin/Release/net48/WebRcp.exe 8088 "$DAT/Rcp" & WEB=$!
trap 'kill $SQL $WEB' EXIT
MONO_IOMAP=all mono src/bin/Release/net48/GnrIfo.exe "$@"
