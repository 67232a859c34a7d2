#!/bin/bash
# Stands in for a real printer: CUPS with the cups-pdf queue "PDF" as default (pages land in $HOME/PDF/).
up() { lpstat -r 2>/dev/null | grep -qx "scheduler is running"; }
up || { mkdir -p /run/cups; setsid /usr/sbin/cupsd -f </dev/null >/dev/null 2>&1 & }
for i in $(seq 50); do up && break; sleep 0.1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
[ "$(lpstat -d 2>/dev/null)" = "system default destination: PDF" ] || lpadmin -d PDF
