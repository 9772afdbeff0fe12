#!/bin/bash
# The printer stand-in: Debian's CUPS with cups-pdf as the default printer "PDF" (prints land in ~/PDF).
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_noopt.ppd 2>/dev/null
lpadmin -d PDF 2>/dev/null
# Each job's file ends in its job id, so jobs of one title (an A3 sheet printed as A4 tiles) do
# not overwrite each other; cups-pdf reads this file at each job.
sed -i 's/^#Label 0$/Label 2/' /etc/cups/cups-pdf.conf
exit 0
