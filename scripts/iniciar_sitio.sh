#!/bin/bash
# Arranca el sitio (src/) en http://127.0.0.1:8080 (PUERTO_SITIO): fastcgi-mono-server4 en 127.0.0.1:9000 (PUERTO_FASTCGI) detrás de
# nginx-light, con su propia configuración, pids y logs en .run/ del repositorio.
# Espera hasta que /forms/ter/ter_tercero.aspx responda. Compilar antes:
#   dotnet build src/sammcomponentes.vbproj
set -u
RAIZ="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
SITIO="$RAIZ/src"
RUN="$RAIZ/.run"
PUERTO="${PUERTO_SITIO:-8080}"
PUERTO_FCGI="${PUERTO_FASTCGI:-9000}"
URL="http://127.0.0.1:$PUERTO/forms/ter/ter_tercero.aspx"
ESPERA="${ESPERA_SITIO:-300}"

# Un sitio anterior se detiene primero.
bash "$RAIZ/scripts/detener_sitio.sh" >/dev/null 2>&1 || true

mkdir -p "$RUN/logs" "$RUN/tmp"
: > "$RUN/logs/mono.log"

export MONO_IOMAP=all
nohup fastcgi-mono-server4 /applications=/:"$SITIO" /socket=tcp:127.0.0.1:$PUERTO_FCGI \
    /loglevels=Standard /logfile="$RUN/logs/mono.log" >"$RUN/logs/mono.out" 2>&1 </dev/null &
echo $! >"$RUN/mono.pid"

cat >"$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/logs/nginx_error.log;
events { worker_connections 256; }
http {
    include /etc/nginx/mime.types;
    default_type application/octet-stream;
    access_log $RUN/logs/nginx_access.log;
    client_body_temp_path $RUN/tmp/body;
    fastcgi_temp_path $RUN/tmp/fastcgi;
    proxy_temp_path $RUN/tmp/proxy;
    uwsgi_temp_path $RUN/tmp/uwsgi;
    scgi_temp_path $RUN/tmp/scgi;
    client_max_body_size 20m;
    server {
        listen 127.0.0.1:$PUERTO;
        server_name 127.0.0.1 localhost;
        root $SITIO;
        # Archivos estáticos: los sirve nginx.
        location ~* ^/(js|css)/.*\.(js|css)\$ {
            try_files \$uri =404;
        }
        # Todo lo demás va a Mono.
        location / {
            fastcgi_pass 127.0.0.1:$PUERTO_FCGI;
            fastcgi_index Default.aspx;
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_param PATH_TRANSLATED \$document_root\$fastcgi_script_name;
            fastcgi_read_timeout 300s;
        }
    }
}
CONF

if ! nginx -e "$RUN/logs/nginx_error.log" -p "$RUN" -c "$RUN/nginx.conf"; then
    echo "nginx no arrancó; ver $RUN/logs/nginx_error.log" >&2
    exit 1
fi

# La primera petición compila las páginas: puede tardar.
FIN=$((SECONDS + ESPERA))
CODIGO=000
while [ $SECONDS -lt $FIN ]; do
    CODIGO=$(curl -s -o /dev/null -w '%{http_code}' --max-time 120 "$URL" || true)
    case "$CODIGO" in
        000|502|503|504) sleep 2 ;;
        *) echo "Sitio en http://127.0.0.1:$PUERTO (ter_tercero.aspx respondió $CODIGO)"; exit 0 ;;
    esac
    if ! kill -0 "$(cat "$RUN/mono.pid")" 2>/dev/null; then
        echo "fastcgi-mono-server4 terminó; ver $RUN/logs/mono.out y mono.log" >&2
        exit 1
    fi
done
echo "El sitio no respondió en $ESPERA s (último código $CODIGO); ver $RUN/logs" >&2
exit 1
