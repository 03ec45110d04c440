#!/usr/bin/env bash
# Printer stand-in: starts Debian's CUPS with a cups-pdf queue "PDF" as the default printer, so
# that ファイル → 印刷 finds a printer and opens its preview (Mono's preview does not send pages to
# it). Needs the packages cups and printer-driver-cups-pdf.
set -e
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 50); do lpstat -r >/dev/null 2>&1 && break; sleep 0.2; done
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
