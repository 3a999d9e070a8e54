#!/bin/bash
# Mono's print preview and printing need an installed printer, which Mono finds through CUPS.
# This script installs CUPS and the cups-pdf backend from Debian when they are missing, starts a
# private cupsd (its own folder WA1_CUPS_DIR, default /tmp/wa1-cups; 127.0.0.1:WA1_CUPS_PORT,
# default 6310; no browsing, no sharing) unless it already answers, and adds the queue "PDF",
# made the default, whose pages become PDF files in $WA1_CUPS_DIR/pdf.
# It prints the line callers need (also kept in $WA1_CUPS_DIR/env):  eval "$(print/cups.sh)"
set -eo pipefail
# lpstat answers in the language of the locale; the checks below read its English text.
export LC_ALL=C LANG=C
DIR=${WA1_CUPS_DIR:-/tmp/wa1-cups}
PORT=${WA1_CUPS_PORT:-6310}
export CUPS_SERVER=127.0.0.1:$PORT
if [ ! -x /usr/sbin/cupsd ] || [ ! -e /usr/lib/cups/backend/cups-pdf ]; then
  apt-get update -qq >&2
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends \
    cups printer-driver-cups-pdf >/dev/null
fi
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
  mkdir -p "$DIR/etc" "$DIR/log" "$DIR/run" "$DIR/cache" "$DIR/spool/tmp" "$DIR/pdf" "$DIR/spool-pdf"
  chmod 1777 "$DIR/pdf" "$DIR/spool-pdf"
  cat >"$DIR/etc/cupsd.conf" <<EOF
Listen 127.0.0.1:$PORT
Browsing No
BrowseLocalProtocols none
DefaultShared No
WebInterface No
LogLevel warn
<Location />
  Order allow,deny
  Allow 127.0.0.1
</Location>
<Policy default>
  <Limit All>
    Order deny,allow
  </Limit>
</Policy>
EOF
  cat >"$DIR/etc/cups-files.conf" <<EOF
ServerRoot $DIR/etc
RequestRoot $DIR/spool
TempDir $DIR/spool/tmp
StateDir $DIR/run
CacheDir $DIR/cache
AccessLog $DIR/log/access_log
ErrorLog $DIR/log/error_log
PageLog $DIR/log/page_log
SystemGroup root
EOF
  /usr/sbin/cupsd -c "$DIR/etc/cupsd.conf" -s "$DIR/etc/cups-files.conf" </dev/null >/dev/null 2>&1
  for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
  lpstat -r | grep -q "is running" || { echo "cupsd did not start; see $DIR/log/error_log" >&2; exit 1; }
fi
# cups-pdf reads /etc/cups/cups-pdf-NAME.conf for the device cups-pdf:/NAME (one per port).
cat >"/etc/cups/cups-pdf-wa1$PORT.conf" <<EOF
Out $DIR/pdf
AnonDirName $DIR/pdf
Spool $DIR/spool-pdf
Log $DIR/log
Grp root
EOF
if ! lpstat -v PDF >/dev/null 2>&1; then
  # A paper source as a real printer has one: PrintForm's Stampa takes the printer's first.
  { cat /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
    printf '%s\n' '*OpenUI *InputSlot/Media Source: PickOne' '*OrderDependency: 20 AnySetup *InputSlot' \
      '*DefaultInputSlot: Auto' '*InputSlot Auto/Automatic: ""' '*CloseUI: *InputSlot'
  } >"$DIR/etc/wa1-pdf.ppd"
  lpadmin -p PDF -E -v "cups-pdf:/wa1$PORT" -P "$DIR/etc/wa1-pdf.ppd" \
    -o PageSize=A4 -o printer-is-shared=false 2>/dev/null
  lpadmin -d PDF
fi
echo "export CUPS_SERVER=$CUPS_SERVER" | tee "$DIR/env"
