#!/bin/bash
# Stand-in for the printer: CUPS with a PDF queue from Debian's printer-driver-cups-pdf, as the
# default printer, since Mono prints and previews only where a printer is installed.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 20); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
