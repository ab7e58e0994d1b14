#!/usr/bin/env bash
# Stand-in for the machine's printers: the "Adobe PDF" printer is a device that is not rebuilt.
# It is a plain CUPS queue named "Adobe PDF" on the cups-pdf backend, which writes each job as a
# PDF to $HOME/PDF; "PDF" and "Draft" are ordinary queues beside it. Installs what it needs from
# Debian's packages when missing, sets the queues up and starts cupsd.
set -euo pipefail
if ! command -v cupsd >/dev/null || ! command -v lpadmin >/dev/null || [ ! -e /usr/lib/cups/backend/cups-pdf ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q cups cups-client printer-driver-cups-pdf
fi
ppd=/usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
stop_cupsd() { pkill -x cupsd || true; while pgrep -x cupsd >/dev/null; do sleep 0.2; done; }
start_cupsd() { cupsd; until lpstat -r 2>/dev/null | grep -qx "scheduler is running"; do sleep 0.2; done; }
stop_cupsd
start_cupsd
for queue in PDF Draft; do
  lpadmin -p "$queue" -E -v cups-pdf:/ -P "$ppd"
done
# lpadmin refuses a name with a space, so "Adobe PDF" is written into printers.conf while cupsd
# is stopped; cupsd takes it when it starts.
stop_cupsd
if ! grep -q '^<Printer Adobe PDF>' /etc/cups/printers.conf; then
  cat >> /etc/cups/printers.conf <<'CONF'
<Printer Adobe PDF>
DeviceURI cups-pdf:/
State Idle
Accepting Yes
</Printer>
CONF
fi
cp "$ppd" "/etc/cups/ppd/Adobe PDF.ppd"
start_cupsd
lpstat -p
