#!/usr/bin/env bash
# The SMTP server: Debian's python3-aiosmtpd on localhost:25, printing each mail it receives.
# Its line length limit is raised, as Mono's SmtpClient sends an all-ASCII HTML body unwrapped.
exec /usr/bin/python3 -u -c 'import sys, aiosmtpd.smtp, aiosmtpd.main
aiosmtpd.smtp.SMTP.line_length_limit = 1 << 20
sys.argv[0] = "aiosmtpd"
aiosmtpd.main.main()' -n -l localhost:25
