#!/usr/bin/env bash
# Compila e inicia o IntegradorA3 com as substitutas da SEFAZ (porta 8702) e do serviço remoto (porta 8701)
# nesta máquina, nas portas que src/app.config dá. Pasta de trabalho: ./trabalho (config.xml, logs,
# consultas e, em trabalho/armazenados, os documentos que o serviço remoto recebeu). Ao fechar o programa
# as substitutas param. PAGINA=n dá o número de documentos por página da distribuição (padrão 50).
set -euo pipefail
raiz=$(cd "$(dirname "$0")" && pwd)
for projeto in src/IntegradorA3.vbproj stubs/Sefaz/Sefaz.vbproj stubs/ServicoRemoto/ServicoRemoto.vbproj; do
  dotnet build "$raiz/$projeto" -v q -nologo
done
mkdir -p "$raiz/trabalho"
cd "$raiz/trabalho"
trap 'kill $(jobs -p) 2>/dev/null' EXIT
mono "$raiz/stubs/Sefaz/bin/Debug/net48/Sefaz.exe" 8702 "${PAGINA:-50}" &
mono "$raiz/stubs/ServicoRemoto/bin/Debug/net48/ServicoRemoto.exe" 8701 armazenados &
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
  mono "$raiz/src/bin/Debug/net48/IntegradorA3.exe"
else
  xvfb-run -a mono "$raiz/src/bin/Debug/net48/IntegradorA3.exe"
fi
