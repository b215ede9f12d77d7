#!/bin/sh
# Stand-in for the printer (a device): CUPS with the cups-pdf queue "PDF" as the default printer.
# A printed page lands as a PDF in ~/PDF.
pgrep -x cupsd >/dev/null || cupsd
lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
