#!/usr/bin/env bash
# Starts the program on this machine: builds it, then serves every application under
# fastcgi-mono-server4 behind nginx on 127.0.0.1:80, at the virtual paths the code's proxies
# and links call. Stop with: ./start.sh stop
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=/tmp/orderfulfilment
if [ "${1:-}" = stop ]; then
  [ -f $run/nginx.pid ] && kill "$(cat $run/nginx.pid)" 2>/dev/null || true
  pkill -f fastcgi-mono-server4 2>/dev/null || true
  pkill -f stubs/sqlserver/tds_server.py 2>/dev/null || true
  pkill -f stubs/ups/ups_rates.py 2>/dev/null || true
  exit 0
fi
mkdir -p $run
# The remote hosts that the code names reach the SQL Server stand-in and the web services here.
for h in remotedb.example MIRALIX-MS7 REPORTS-SRV7 bankserver.example www.ups.com www.miralix.example www.services.example \
  www.distservice.example www.services-host.example www.webservices.example www.bankservices.example \
  www.crosstab-samples.example www.miralix.ws db.regsite.example www.regsite.example \
  www.crosstab-reports.example; do
  grep -q " $h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts
done
pgrep -f stubs/sqlserver/tds_server.py >/dev/null ||
  nohup python3 stubs/sqlserver/tds_server.py db > $run/sqlserver.log 2>&1 &
pgrep -f stubs/ups/ups_rates.py >/dev/null || nohup python3 stubs/ups/ups_rates.py > $run/ups.log 2>&1 &
export MONO_IOMAP=all
dotnet build OrderFulfilment.slnx -nologo -v q >/dev/null
apps=(
  /CalvaZa:019_CalvaZa/src
  /GalviTra:010_GalviTra/src
  /GarveVan:001_GarveVan/src
  /OmegaWS:015_OmegaWS/src
  /ReportsWS:020_ReportsWS/src
  /ctreports:017_ctreports/src
  /CTSchema:018_CTSchema/src
  /stubs:stubs/services
  /CROrdersCT:013_CROrdersCT/src
  /cfr:016_cfr/src
)
list=""
for a in "${apps[@]}"; do list="$list,${a%%:*}:$root/${a#*:}"; done
nohup fastcgi-mono-server4 /socket=tcp:127.0.0.1:9000 /applications="${list#,}" > $run/fastcgi.log 2>&1 &
# A self-signed certificate for the https remote hosts, trusted by Mono for this user only.
if ! openssl x509 -in $run/tls.crt -noout -ext subjectAltName 2>/dev/null | grep -q www.miralix.ws; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=www.crosstab-reports.example \
    -addext subjectAltName=DNS:www.crosstab-reports.example,DNS:www.miralix.ws -keyout $run/tls.key -out $run/tls.crt 2>/dev/null
  # twice: when an older certificate of the same name is trusted, the first pass drops both
  cert-sync --quiet --user $run/tls.crt && cert-sync --quiet --user $run/tls.crt
fi
sed "s#@RUN@#$run#g" stubs/web/nginx.conf > $run/nginx.conf
nginx -c $run/nginx.conf
echo "serving on http://127.0.0.1/ (logs in $run)"
