#!/bin/bash
# Detiene el sitio que arrancó scripts/iniciar_sitio.sh: nginx y fastcgi-mono-server4, por los pids
# guardados en .run/.
set -u
RAIZ="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="$RAIZ/.run"

detener() { # archivo de pid
    local PID
    [ -f "$1" ] || return 0
    PID="$(cat "$1")"
    if [ -n "$PID" ] && kill -0 "$PID" 2>/dev/null; then
        kill "$PID" 2>/dev/null
        for _ in $(seq 1 50); do
            kill -0 "$PID" 2>/dev/null || break
            sleep 0.1
        done
        kill -0 "$PID" 2>/dev/null && kill -9 "$PID" 2>/dev/null
    fi
    rm -f "$1"
}

# nginx: el maestro termina a sus trabajadores.
detener "$RUN/nginx.pid"
detener "$RUN/mono.pid"
echo "Sitio detenido"
