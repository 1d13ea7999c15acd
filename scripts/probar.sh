#!/usr/bin/env bash
# Builds every project, starts the site on 127.0.0.1:8080, runs the tests under Mono and stops the site.
# Ends with the line "N passed, N failed"; exits non-zero when the build or any test fails.
set -uo pipefail
raiz="$(cd "$(dirname "$0")/.." && pwd)"
cd "$raiz"
dotnet build src/sammcomponentes.vbproj -nologo -v q || exit 1
dotnet build tests/samm.Pruebas/samm.Pruebas.vbproj -nologo -v q || exit 1
bash scripts/iniciar_sitio.sh || { bash scripts/detener_sitio.sh; exit 1; }
consola="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)"
resultado="$raiz/.run/pruebas.xml"
MONO_IOMAP=all mono "$consola" tests/samm.Pruebas/bin/Debug/net48/samm.Pruebas.dll -parallel none -xml "$resultado"
codigo=$?
bash scripts/detener_sitio.sh
python3 - "$resultado" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
    print("%s passed, %s failed" % (a.get("passed"), int(a.get("failed")) + int(a.get("errors"))))
except Exception as e:
    print("0 passed, 1 failed")
PY
exit $codigo
