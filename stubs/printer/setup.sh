#!/usr/bin/env bash
# Stand-in for a printer: Debian's CUPS with a default queue, "StandInPrinter", that writes each
# job to FOLDER/out.pdf (the last job overwrites the one before). Run it before starting
# FileUpdateUtility, since Mono reads the printer list when the program starts.
# Usage: bash stubs/printer/setup.sh FOLDER
set -e
folder=$(realpath -m "${1:?usage: setup.sh FOLDER}")
mkdir -p "$folder"
if ! command -v cupsd >/dev/null || ! command -v lpadmin >/dev/null || [ ! -d /usr/share/ppd/cupsfilters ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y cups cups-client cups-filters
fi
grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || echo 'FileDevice Yes' >> /etc/cups/cups-files.conf
# A running cupsd is restarted so that it reads FileDevice.
if pgrep -x cupsd >/dev/null; then pkill -x cupsd; sleep 1; fi
cupsd
for i in $(seq 1 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpadmin -p StandInPrinter -E -v "file://$folder/out.pdf" -P /usr/share/ppd/cupsfilters/Generic-PDF_Printer-PDF.ppd
lpadmin -d StandInPrinter
echo "printer StandInPrinter: jobs go to $folder/out.pdf"
