#!/bin/bash
# Printer stand-in: starts CUPS with the cups-pdf printer "PDF" as the default printer, so that
# printing writes a PDF (cups-pdf puts it under /var/spool/cups-pdf/). Needs root.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.1; done
ppd=$(find /usr/share/ppd -name 'CUPS-PDF*.ppd' | head -n 1)
lpadmin -p PDF -v cups-pdf:/ -E -P "$ppd"
lpadmin -d PDF
