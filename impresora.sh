#!/bin/bash
# Starts the print system when it is not running: Debian's CUPS (cupsd, which has no init system
# to start it here) with its PDF printer (printer-driver-cups-pdf), added from the package's PPD
# when it is missing. What is printed on PDF lands as a PDF file in ~/PDF/.
set -euo pipefail
if [ "$(LC_ALL=C lpstat -r 2>&1)" != 'scheduler is running' ]; then
    /usr/sbin/cupsd
    for _ in $(seq 30); do [ "$(LC_ALL=C lpstat -r 2>&1)" = 'scheduler is running' ] && break; sleep 1; done
fi
if ! lpstat -v PDF > /dev/null 2>&1; then
    lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E
fi
