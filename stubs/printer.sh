#!/bin/sh
# Stand-in for a printer: starts Debian's CUPS when it is not running and makes a cups-pdf queue
# the default printer, since Mono prints and previews only through an installed printer. Printed
# pages land as PDF files in the printing user's ~/PDF (cups-pdf's Out folder; /root/PDF as root).
set -e
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
  /usr/sbin/cupsd
  i=0
  while ! lpstat -r 2>/dev/null | grep -q "is running" && [ $i -lt 50 ]; do sleep 0.2; i=$((i + 1)); done
fi
if ! lpstat -p PDF >/dev/null 2>&1; then
  lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null \
    || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
fi
lpadmin -d PDF
lpstat -d
