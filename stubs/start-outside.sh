#!/usr/bin/env bash
# Starts the stand-ins for the outside systems (HOSTS.md): builds the TMS web service (H5) into
# src/bin (served by the site at /LORSANIX/stubs/ActualizaBitacora.asmx, keeping its data in
# /tmp/lorsanix/tms/tms.xml), and starts in the background
#   SMTP (H9)      on 127.0.0.1:$SMTP_PORT (2525), messages to /tmp/lorsanix/mail/<n>.eml
#   FTP (H10, H11) on 127.0.0.1:$FTP_PORT (2121), uploads to /tmp/lorsanix/ftp/<path>
#                  (folders easywms/ and xml/ made here), user/password from $FTP_USER/$FTP_PASS,
#                  else from src/web.config userFTP/passFTP
# SMTP_USER/SMTP_PASS (optional) make the SMTP stand-in require that AUTH.
# Stop them with: bash stubs/start-outside.sh stop
set -euo pipefail
HERE="$(cd "$(dirname "$0")" && pwd)"
ROOT="$(dirname "$HERE")"
RUN=/tmp/lorsanix
SMTP_PORT=${SMTP_PORT:-2525}
FTP_PORT=${FTP_PORT:-2121}

stop() {
  for p in smtp ftp; do
    [ -f $RUN/$p.pid ] && kill "$(cat $RUN/$p.pid)" 2>/dev/null || true
    rm -f $RUN/$p.pid
  done
}
if [ "${1:-}" = "stop" ]; then stop; exit 0; fi
stop

setting() { sed -n "s/.*key=\"$1\" value=\"\([^\"]*\)\".*/\1/p" "$ROOT/src/web.config" | head -1; }
FTP_USER=${FTP_USER:-$(setting userFTP)}
FTP_PASS=${FTP_PASS:-$(setting passFTP)}

mkdir -p $RUN/mail $RUN/ftp/easywms $RUN/ftp/xml $RUN/tms
dotnet build "$HERE/Tms/Tms.vbproj" -nologo -v q
dotnet build "$HERE/Smtp/Smtp.vbproj" -nologo -v q -o "$HERE/Smtp/bin/out"
dotnet build "$HERE/Ftp/Ftp.vbproj" -nologo -v q -o "$HERE/Ftp/bin/out"

# Mono's SmtpClient speaks TLS 1.0 only: the SMTP stand-in gets an OpenSSL setting that allows it.
OPENSSL_CONF="$HERE/Smtp/openssl.cnf" nohup dotnet "$HERE/Smtp/bin/out/Smtp.dll" $SMTP_PORT $RUN/mail ${SMTP_USER:+"$SMTP_USER" "${SMTP_PASS:-}"} > $RUN/smtp.log 2>&1 &
echo $! > $RUN/smtp.pid
nohup dotnet "$HERE/Ftp/bin/out/Ftp.dll" $FTP_PORT $RUN/ftp ${FTP_USER:+"$FTP_USER" "${FTP_PASS:-}"} > $RUN/ftp.log 2>&1 &
echo $! > $RUN/ftp.pid

for port in $SMTP_PORT $FTP_PORT; do
  for i in $(seq 1 30); do
    (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break
    [ $i = 30 ] && { echo "port $port does not answer (see $RUN/smtp.log, $RUN/ftp.log)"; exit 1; }
    sleep 0.5
  done
done

# Mono (the site) must trust the SMTP stand-in's certificate for STARTTLS (MandaNotificacion).
# --user: cert-sync replaces the whole store it writes, and the user store holds only this one.
cert-sync --user $RUN/smtp/cert.pem > /dev/null
echo "SMTP stand-in: 127.0.0.1:$SMTP_PORT -> $RUN/mail/   FTP stand-in: ftp://127.0.0.1:$FTP_PORT/ -> $RUN/ftp/   TMS: /LORSANIX/stubs/ActualizaBitacora.asmx -> $RUN/tms/tms.xml"
