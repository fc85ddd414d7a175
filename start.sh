#!/usr/bin/env bash
# Installs what is missing, builds, and starts the site on http://127.0.0.1:8080/:
# MariaDB (database and login "vault", db/schema.sql), fastcgi-mono-server4 on 127.0.0.1:9000 and nginx.
# Run it again to rebuild and restart the site; stop.sh stops it.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
mkdir -p .run

missing=()
for package in mono-complete mono-fastcgi-server4 nginx-light mariadb-server llvm; do
    dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null
fi

dotnet build src/App.vbproj -nologo -v quiet

if ! mariadb-admin ping --silent 2>/dev/null; then
    service mariadb start >/dev/null
    touch .run/mariadb-started
fi
for _ in $(seq 60); do mariadb-admin ping --silent >/dev/null 2>&1 && break; sleep 1; done
mariadb <<'SQL'
CREATE DATABASE IF NOT EXISTS vault;
CREATE USER IF NOT EXISTS 'vault'@'127.0.0.1' IDENTIFIED BY 'vault';
CREATE USER IF NOT EXISTS 'vault'@'localhost' IDENTIFIED BY 'vault';
GRANT ALL ON vault.* TO 'vault'@'127.0.0.1';
GRANT ALL ON vault.* TO 'vault'@'localhost';
SQL
mariadb vault < db/schema.sql

bash stop.sh site
nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 > .run/fastcgi.log 2>&1 &
echo $! > .run/fastcgi.pid
nginx -p "$ROOT/" -c nginx.conf

for _ in $(seq 120); do
    curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/login.aspx | grep -q 200 && break
    sleep 1
done
curl -sf -o /dev/null http://127.0.0.1:8080/login.aspx || { echo "The site did not start: see .run/fastcgi.log" >&2; exit 1; }
echo "Site started. Sign in with, for example:"
echo "http://127.0.0.1:8080/login.aspx?UserID=alice&PasswordListID=1&PasswordList=Servers&PasswordStrengthPolicyID=1&ScreenResolution=1920x1080&PassiveNode=False&UserCultureInfo=&CultureInfo=en-US&HideFieldsRequestAccess=False:False:False&Notes_Visible=True&PasswordMaskingLength=0&ReturnUrl=/passwords/shared/requestpasswords.aspx"
