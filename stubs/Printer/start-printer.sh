#!/bin/sh
# Sets up the CUPS PDF printer the program prints to: starts cupsd if it is not running and adds the
# default printer "PDF" (printer-driver-cups-pdf); printed reports land as PDF in ~/PDF, named with the job
# number (...-job_<n>.pdf, n as lpstat shows it). The queue is raw: Mono
# sends PostScript already laid out, and the filters would turn its landscape pages once more.
for p in cups printer-driver-cups-pdf; do dpkg -s $p >/dev/null 2>&1 || NEED="$NEED $p"; done
if [ -n "$NEED" ]; then apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $NEED; fi
sed -i 's/^#\?Label .*/Label 2/' /etc/cups/cups-pdf.conf
lpstat -r | grep -q "is running" || { mkdir -p /run/cups && cupsd; }
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r | grep -q "is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m raw 2>/dev/null
lpadmin -d PDF
