#!/usr/bin/env bash
# Stand-in for a printer (a device): readies CUPS with Debian's printer-driver-cups-pdf as the
# default queue, so that コピー印刷 writes a PDF file (as root, in ~/PDF) instead of paper.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get install -y -qq --no-install-recommends cups cups-client printer-driver-cups-pdf > /dev/null
pgrep -x cupsd > /dev/null || cupsd
for i in $(seq 1 20); do lpstat -r > /dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF > /dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
