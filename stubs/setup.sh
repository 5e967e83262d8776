#!/usr/bin/env bash
# Sets this machine up for LanroZa and DalroLio with their stand-ins (see README.md): Debian's
# packages, the stand-in MYOB ODBC driver (Debian's SQLite ODBC driver with the setup library
# built from native/myosetup.c) in odbcinst.ini and in Mono's registry, the sample datafile
# myob/Sample.myo, WINDIR (default: stubs/windows) with an openrda.ini, and CUPS running with
# cups-pdf's PDF printer (A4) as the default printer. It defines no DSN.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
driver="MYOB ODBC Stand-in (SQLite3)"

pkgs="mono-complete xvfb xauth gcc unixodbc libsqliteodbc sqlite3 python3-aiosmtpd cups printer-driver-cups-pdf"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi

gcc -shared -fPIC -O2 -o "$here/native/libmyosetup.so" "$here/native/myosetup.c" -l:libodbcinst.so.2
sqlitedrv=$(find /usr/lib -name libsqlite3odbc.so | head -n 1)
odbcinst -u -d -n "$driver" >/dev/null 2>&1 || true
printf '[%s]\nDescription=SQLite3 ODBC driver standing in for the MYOB ODBC driver\nDriver=%s\nSetup=%s\n' \
    "$driver" "$sqlitedrv" "$here/native/libmyosetup.so" | odbcinst -i -d -r >/dev/null
mkdir -p "/etc/mono/registry/LocalMachine/software/odbc/odbcinst.ini/$driver"

[ -f "$here/myob/Sample.myo" ] || sqlite3 "$here/myob/Sample.myo" < "$here/myob/Sample.sql"

windir=${WINDIR:-$here/windows}
mkdir -p "$windir/schema"
printf '[Common]\nSchemaPath=%s\n' "$windir/schema" > "$windir/openrda.ini"

pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 1 50); do lpstat -r >/dev/null 2>&1 && break; sleep 0.2; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -p PDF -o PageSize=A4 && lpadmin -d PDF
