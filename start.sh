#!/bin/bash
# Builds and starts the site on 127.0.0.1:8080: the SQL Server stand-in loaded with the schema and
# the .sql files named here, fastcgi-mono-server4 and nginx. Their PIDs go to $run; stop.sh stops them.
set -e
cd "$(dirname "$0")"
root=$PWD run=/tmp/actdatasearch
mkdir -p $run
dotnet build -v q -nologo src/UIActDataSearchWeb.vbproj
dotnet build -v q -nologo -o $run/sqlserver stubs/SqlServer/SqlServer.vbproj
rm -rf /tmp/*-temp-aspnet-*
dotnet $run/sqlserver/SqlServer.dll src/App_Data/ActData.sql "$@" > $run/sqlserver.log 2>&1 &
echo $! > $run/sqlserver.pid
PATH=$root/stubs:$PATH fastcgi-mono-server4 --applications=/:$root/src --socket=tcp:127.0.0.1:9000 > $run/fastcgi.log 2>&1 &
echo $! > $run/fastcgi.pid
cat > $run/nginx.conf <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:8080;
    root $root/src;
    location / { fastcgi_pass 127.0.0.1:9000; include /etc/nginx/fastcgi_params; fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; }
  }
}
CONF
nginx -c $run/nginx.conf &
for i in $(seq 60); do
  case $(curl -s -o /dev/null -w "%{http_code}" http://127.0.0.1:8080/WebForm1.aspx) in 000|502) ;; *) exit 0 ;; esac
  sleep 2
done
echo "the site did not answer" >&2; tail -n 20 $run/*.log >&2; exit 1
