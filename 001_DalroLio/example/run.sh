#!/usr/bin/env bash
# The README's example command: starts the SQL Server stand-in (on a fresh copy of its sample
# data) and a local SMTP server that prints each mail (stubs/smtp.sh), then mails the mobile sales report for the
# date range given (default: March 2026) with SalesReportMail.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
bash "$here/../../stubs/setup.sh"
dotnet build "$here/SalesReportMail.vbproj" -nologo -v q
db=$(mktemp -d)/standin.db
sqlite3 "$db" < "$here/../../stubs/SqlServer/Schema.sql"
mono "$here/../../stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe" 14330 "$db" & sql=$!
bash "$here/../../stubs/smtp.sh" & smtp=$!
trap 'kill $sql $smtp' EXIT
sleep 2
mono "$here/bin/Debug/net48/SalesReportMail.exe" "${1:-2026-03-01}" "${2:-2026-03-31}" ${3:+"$3"}
sleep 1
