#!/usr/bin/env bash
# Builds the solution and starts what the site needs on this machine: PostgreSQL with the SSO and
# member databases (created from db/ and stubs/member/ on first start), the mail stand-in
# (aiosmtpd on 127.0.0.1:2525, messages in .run/mail/new), and fastcgi-mono-server4 behind nginx:
# the site at http://127.0.0.1:8080/SSO/, the member-site stand-in at /member/.
# Run it again to rebuild and restart the site. Needs the Debian packages named in the README.
set -euo pipefail
cd "$(dirname "$0")/.."
root=$(pwd)
run="$root/.run"
mkdir -p "$run/mail/new" "$run/mail/cur" "$run/mail/tmp" "$run/nginx"
export MONO_IOMAP=all

dotnet build Security.sln -nologo -v q

# PostgreSQL, and the databases on first start.
pg_ctlcluster 15 main status >/dev/null 2>&1 || pg_ctlcluster 15 main start
psql_admin() { su postgres -c "psql -v ON_ERROR_STOP=1 -qAt $*"; }
if [ -z "$(psql_admin "-c \"select 1 from pg_roles where rolname = 'sso'\"")" ]; then
    psql_admin "-c \"create role sso login password 'sso'\""
fi
load() { PGPASSWORD=sso psql -v ON_ERROR_STOP=1 -q -h 127.0.0.1 -U sso -d "$1" -f "$2"; }
if [ -z "$(psql_admin "-c \"select 1 from pg_database where datname = 'sso'\"")" ]; then
    su postgres -c "createdb -O sso sso"
    load sso db/sso.sql
    load sso db/seed.sql
fi
if [ -z "$(psql_admin "-c \"select 1 from pg_database where datname = 'member'\"")" ]; then
    su postgres -c "createdb -O sso member"
    load member stubs/member/member.sql
fi

# The mail stand-in.
if ! (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null; then
    setsid nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox "$run/mail" \
        >"$run/smtp.log" 2>&1 < /dev/null &
fi

# The site: fastcgi-mono-server4 behind nginx (restarted on every start).
for name in fastcgi nginx; do
    if [ -f "$run/$name.pid" ]; then kill "$(cat "$run/$name.pid")" 2>/dev/null || true; rm -f "$run/$name.pid"; fi
done
sleep 1
setsid nohup fastcgi-mono-server4 "/applications=/SSO:$root/src/,/member:$root/stubs/MemberSite/" \
    /socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$run/fastcgi.pid"
cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log $run/nginx-access.log;
    client_body_temp_path $run/nginx/body;
    fastcgi_temp_path $run/nginx/fastcgi;
    proxy_temp_path $run/nginx/proxy;
    uwsgi_temp_path $run/nginx/uwsgi;
    scgi_temp_path $run/nginx/scgi;
    server {
        listen 127.0.0.1:8080;
        location / {
            fastcgi_pass 127.0.0.1:9000;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
nginx -c "$run/nginx.conf"

# Wait until the site answers; the first requests compile the pages, the user controls and the web service.
for i in $(seq 1 60); do
    if curl -sf -o /dev/null -m 120 http://127.0.0.1:8080/SSO/Login.aspx; then break; fi
    sleep 1
done
curl -s -o /dev/null -m 120 http://127.0.0.1:8080/SSO/webservice/service.asmx
curl -s -o /dev/null -m 120 http://127.0.0.1:8080/member/ValidateUser.aspx
echo "Site: http://127.0.0.1:8080/SSO/  (administrator vendor: $(PGPASSWORD=sso psql -qAt -h 127.0.0.1 -U sso -d sso -c "select username || ' / ' || password from vendor where isadminvendor order by id limit 1"))"
