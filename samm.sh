#!/bin/bash
# samm.sh iniciar: builds, makes the database anew and starts the site on 127.0.0.1:8085.
# samm.sh probar: the same, runs the tests, then stops the site.  samm.sh detener: stops it.
set -e
cd "$(dirname "$0")"

iniciar() {
    dotnet build 001_sammcomponentes/src/sammcomponentes.vbproj -nologo -v q
    dotnet build stubs/stubs.vbproj -nologo -v q
    mkdir -p run App_Data
    rm -f App_Data/samm.db
    cat 003_capadatos/src/esquema.sql stubs/datos.sql | sqlite3 App_Data/samm.db
    fastcgi-mono-server4 /applications=/:"$PWD" /socket=tcp:127.0.0.1:9085 > run/fastcgi.log 2>&1 &
    echo $! > run/fastcgi.pid
    nginx -p "$PWD/" -c "$PWD/nginx.conf" > /dev/null 2>&1 &
    for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8085/imagenes/boton.png && break; sleep 1; done
    echo "http://127.0.0.1:8085/stubs/ingreso.aspx?usuario=1&empresa=1&volver=/001_sammcomponentes/src/cargarItemDocumento.aspx?d=1"
}

detener() {
    for f in run/*.pid; do [ -f "$f" ] && kill "$(cat "$f")" && rm -f "$f"; done; true
}

case "$1" in
    iniciar) iniciar ;;
    detener) detener ;;
    probar) trap detener EXIT; iniciar; dotnet test pruebas/pruebas.vbproj -nologo ;;
    *) echo "uso: $0 iniciar|probar|detener"; exit 2 ;;
esac
