#!/usr/bin/env bash
# Sets up this machine for the program, its tests and tries: packages, the PostgreSQL database
# that stands in for the SQL Server one, the data files under Caminho, and the stand-ins.
# Idempotent; run as root. VELDATIA_DB and VELDATIA_CAMINHO choose another database or folder.
set -euo pipefail
cd "$(dirname "$0")/.."
DB=${VELDATIA_DB:-veldatia}
CAMINHO=${VELDATIA_CAMINHO:-/var/lib/veldatia/caminho}

# --- packages ---
if ! command -v mono >/dev/null || ! command -v pg_ctlcluster >/dev/null || ! command -v nginx >/dev/null || ! command -v pdftotext >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete ca-certificates-mono postgresql nginx openssl poppler-utils >/dev/null
fi

# pt_BR.UTF-8 (LANG of every run): without it Mono's default encoding is ASCII.
if ! locale -a 2>/dev/null | grep -qi '^pt_BR.utf8$'; then
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq locales >/dev/null
  sed -i 's/^# *pt_BR.UTF-8 UTF-8/pt_BR.UTF-8 UTF-8/' /etc/locale.gen && locale-gen >/dev/null
fi

# --- database ---
pg_ctlcluster "$(ls /usr/lib/postgresql | sort -n | tail -1)" main start 2>/dev/null || true
until su postgres -c "psql -qAtc 'SELECT 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -qc \"DO \\\$\\\$ BEGIN CREATE ROLE veldatia LOGIN SUPERUSER PASSWORD 'veldatia'; EXCEPTION WHEN duplicate_object THEN NULL; END \\\$\\\$\""
su postgres -c "dropdb --if-exists --force $DB && createdb -O veldatia $DB"
PGPASSWORD=veldatia psql -q -h localhost -U veldatia -d "$DB" -v ON_ERROR_STOP=1 -f db/schema.sql

# --- data files under Caminho ---
mkdir -p "$CAMINHO/log" "$CAMINHO/CTERepositorioTemp" "$CAMINHO/Repositorio"
if [ -d src/Caminho ]; then cp -r src/Caminho/. "$CAMINHO/"; fi

# --- stand-ins ---
# Outside services (see stubs/StandIn/Program.vb): a local CA and one server certificate for every https
# host name the code calls, those names sent to 127.0.0.1 in /etc/hosts, nginx ending TLS on 127.0.0.1:443
# (and :6061, the eFrete settings' port) and handing each request to the stand-in with its Host header,
# the stand-in built and started, and the branches' A1 test certificates. Safe to run again.
SI_ROOT="$PWD"  # the top of this script went to the repo root
STANDIN_PORT="${STANDIN_PORT:-8180}"
STANDIN_LOG="${STANDIN_LOG:-/tmp/standin}"
PKI=/var/lib/veldatia
# https hosts named by the built code and by the URL settings in src/My/Settings.Designer.vb
STANDIN_HOSTS="mdfe.svrs.rs.gov.br mdfe-homologacao.svrs.rs.gov.br
 cte.svrs.rs.gov.br cte-homologacao.svrs.rs.gov.br cte.fazenda.pr.gov.br homologacao.cte.fazenda.pr.gov.br
 www1.cte.fazenda.gov.br dfe-servico.svrs.rs.gov.br
 nfe.svrs.rs.gov.br nfe-homologacao.svrs.rs.gov.br nfe.sefazrs.rs.gov.br nfe.fazenda.sp.gov.br
 homologacao.nfe.fazenda.sp.gov.br www.nfe.fazenda.gov.br hom1.nfe.fazenda.gov.br
 appservices.antt.gov.br appservices-hml.antt.gov.br gerador-ciot.example
 integra-api.nddcargo.com.br integra-api-hmg.nddcargo.com.br
 transportesbra.com.br dev.transportesbra.com.br sistema.efrete.com dev.efrete.com
 webserver.averba.com.br tms.lognex.com.br portalws.simfrete.com portaltest.simfrete.com"
mkdir -p "$PKI"

# Local CA, trusted by the system and by Mono.
if [ ! -s "$PKI/ca.crt" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -sha256 -days 3650 -keyout "$PKI/ca.key" -out "$PKI/ca.crt" \
    -subj "/CN=Stand-in CA (local tests)" -addext "basicConstraints=critical,CA:TRUE" \
    -addext "keyUsage=critical,keyCertSign,cRLSign" 2>/dev/null
  rm -f "$PKI/server.crt"
fi
cp "$PKI/ca.crt" /usr/local/share/ca-certificates/veldatia-standin-ca.crt
update-ca-certificates >/dev/null 2>&1
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt

# One server certificate for all the names; made again when the list changes.
SI_SAN="$(for h in $STANDIN_HOSTS; do printf 'DNS:%s,' "$h"; done)DNS:localhost,IP:127.0.0.1"
if [ ! -s "$PKI/server.crt" ] || [ "$(cat "$PKI/server.san" 2>/dev/null)" != "$SI_SAN" ]; then
  openssl req -newkey rsa:2048 -nodes -keyout "$PKI/server.key" -out "$PKI/server.csr" -subj "/CN=stand-in" 2>/dev/null
  printf 'subjectAltName=%s\nbasicConstraints=CA:FALSE\nkeyUsage=digitalSignature,keyEncipherment\nextendedKeyUsage=serverAuth\n' \
    "$SI_SAN" > "$PKI/server.ext"
  openssl x509 -req -in "$PKI/server.csr" -CA "$PKI/ca.crt" -CAkey "$PKI/ca.key" -CAcreateserial -sha256 -days 800 \
    -extfile "$PKI/server.ext" -out "$PKI/server.crt" 2>/dev/null
  echo "$SI_SAN" > "$PKI/server.san"
fi

# /etc/hosts: the names to this machine (rewritten in place: /etc/hosts may be a mount).
{ grep -v '# stand-in$' /etc/hosts || true; for h in $STANDIN_HOSTS; do echo "127.0.0.1 $h # stand-in"; done; } > /tmp/hosts.standin
cat /tmp/hosts.standin > /etc/hosts && rm -f /tmp/hosts.standin

# nginx: TLS for those names, to the stand-in with the original Host header.
cat > /etc/nginx/conf.d/veldatia-standin.conf <<NGINX
# Stand-in for the outside services: TLS here, then stubs/StandIn on port $STANDIN_PORT.
server {
    listen 127.0.0.1:443 ssl;
    listen 127.0.0.1:6061 ssl;
    server_name _;
    ssl_certificate $PKI/server.crt;
    ssl_certificate_key $PKI/server.key;
    client_max_body_size 100m;
    location / {
        proxy_pass http://127.0.0.1:$STANDIN_PORT;
        proxy_set_header Host \$host;
        proxy_http_version 1.1;
        proxy_read_timeout 300s;
    }
}
NGINX
nginx -t -q
if [ -s /run/nginx.pid ] && kill -0 "$(cat /run/nginx.pid)" 2>/dev/null; then nginx -s reload 2>/dev/null; else nginx; fi

# A1 test certificates of the branches (PKCS#12 in the legacy encryption Mono reads), issued by the local CA:
# a1.pfx valid for 2 years, a1-expired.pfx already expired; passwords in a1.pwd / a1-expired.pwd.
si_a1() { # name startdate enddate
  local d; d="$(mktemp -d)"; touch "$d/index.txt"; echo 1000 > "$d/serial"
  printf '[ca]\ndefault_ca=x\n[x]\ndatabase=%s/index.txt\nserial=%s/serial\nnew_certs_dir=%s\ndefault_md=sha256\npolicy=p\nx509_extensions=e\n[p]\ncountryName=optional\norganizationName=optional\ncommonName=supplied\n[e]\nbasicConstraints=CA:FALSE\nkeyUsage=digitalSignature,nonRepudiation,keyEncipherment\nextendedKeyUsage=clientAuth,emailProtection\n' "$d" "$d" "$d" > "$d/ca.cnf"
  openssl req -newkey rsa:2048 -nodes -keyout "$d/k.pem" -out "$d/r.csr" -subj "/C=BR/O=ICP-Brasil/CN=EMPRESA TESTE:12345678000195" 2>/dev/null
  openssl ca -batch -config "$d/ca.cnf" -cert "$PKI/ca.crt" -keyfile "$PKI/ca.key" -in "$d/r.csr" -out "$d/c.pem" \
    -startdate "$2" -enddate "$3" -notext -preserveDN 2>/dev/null
  openssl rand -hex 12 > "$PKI/$1.pwd"
  openssl pkcs12 -export -inkey "$d/k.pem" -in "$d/c.pem" -certfile "$PKI/ca.crt" -out "$PKI/$1.pfx" -passout "file:$PKI/$1.pwd" \
    -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  chmod 600 "$PKI/$1.pfx" "$PKI/$1.pwd"; rm -rf "$d"
}
if [ ! -s "$PKI/a1.pfx" ] || ! openssl pkcs12 -in "$PKI/a1.pfx" -passin "file:$PKI/a1.pwd" -nokeys -clcerts 2>/dev/null \
     | openssl x509 -noout -checkend 2592000 >/dev/null 2>&1; then
  si_a1 a1 "$(date -u -d "-1 day" +%Y%m%d000000Z)" "$(date -u -d '+2 years' +%Y%m%d000000Z)"
fi
[ -s "$PKI/a1-expired.pfx" ] || si_a1 a1-expired "$(date -u -d '-2 years' +%Y%m%d000000Z)" "$(date -u -d '-1 day' +%Y%m%d000000Z)"

# The stand-in: built, (re)started in the background, waited for.
dotnet build "$SI_ROOT/stubs/StandIn/StandIn.vbproj" -nologo -v q
SI_PID="$PKI/standin-$STANDIN_PORT.pid"
if [ -s "$SI_PID" ] && grep -q StandIn.exe "/proc/$(cat "$SI_PID")/cmdline" 2>/dev/null; then kill "$(cat "$SI_PID")"; sleep 1; fi
mkdir -p "$STANDIN_LOG"
TZ=America/Sao_Paulo nohup mono "$SI_ROOT/stubs/StandIn/bin/Debug/net48/StandIn.exe" "$STANDIN_PORT" "$STANDIN_LOG" > "$STANDIN_LOG.out" 2>&1 &
echo $! > "$SI_PID"
for i in $(seq 60); do (exec 3<>"/dev/tcp/127.0.0.1/$STANDIN_PORT") 2>/dev/null && break; sleep 0.5; done
(exec 3<>"/dev/tcp/127.0.0.1/$STANDIN_PORT") 2>/dev/null || { echo "stand-in did not start, see $STANDIN_LOG.out"; exit 1; }
echo "stand-in on port $STANDIN_PORT behind nginx (https on 127.0.0.1:443), log folder $STANDIN_LOG"
