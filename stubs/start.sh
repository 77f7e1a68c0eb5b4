#!/usr/bin/env bash
# Starts the plug-in as its host does: the database stand-in with sample Kasse values, the
# FinanzOnline stand-in on https://localhost:44300 for the participant TID123 / BEN456 / PIN geheim,
# then the host stand-in, which shows FormFON.
set -e
cd "$(dirname "$0")"
bash mariadb.sh
mariadb --no-defaults -h127.0.0.1 -P33061 -uroot intrasell_daten_2 <<'SQL'
REPLACE INTO vars VALUES
 ('REG_KASSE_IDENTIFIKATION', 'KASSE01'),
 ('REG_KASSE_AES', 'q1n3Xo9rXW0ZmC1Yk6TjJ8y2c2ZlU3cCeMKA0Y2UjZQ='),
 ('REG_KASSE_ZERTIFIKAT', '123456789'),
 ('REG_KASSE_STARTBELEG_MASCHINENLESBARENCODE_PAR10', '_R1-AT1_KASSE01_1_2026-12-01T09:00:00_0,00_0,00_0,00_0,00_0,00_AAAAAAAAAAA=_75bcd15_S0FTU0UwMQ==_c2lnbmF0dXI='),
 ('REG_KASSE_MONATSBELEG_MASCHINENLESBARENCODE_PAR10', '_R1-AT1_KASSE01_31_2026-12-31T23:59:00_0,00_0,00_0,00_0,00_0,00_AAAAAAAAAAA=_75bcd15_cHJldmlvdXM=_c2lnbmF0dXI=');
SQL
bash cert.sh
dotnet build Host -v q -nologo
dotnet build FinanzOnline -v q -nologo
mono FinanzOnline/bin/Debug/net48/FinanzOnline.exe 44300 TID123 BEN456 geheim localhost.pfx &
trap 'kill $!' EXIT
settings=Host/bin/Debug/net48/IntraSell.settings
setting() { touch "$settings"; sed -i "/^$1=/d" "$settings"; echo "$1=$2" >> "$settings"; }
setting intrasell_daten_2_ConnectionString "Server=127.0.0.1;Port=33061;User ID=root;Database=intrasell_daten_2"
setting FinanzOnline_BaseAddress https://localhost:44300
mono Host/bin/Debug/net48/Host.exe
