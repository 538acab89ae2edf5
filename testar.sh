#!/usr/bin/env bash
# Compila o programa, as substitutas e os testes, e roda os testes sob Xvfb (a última linha diz "N passed, N failed").
set -euo pipefail
raiz=$(cd "$(dirname "$0")" && pwd)
dotnet build "$raiz/tests/IntegradorA3.Tests/IntegradorA3.Tests.vbproj" -v q -nologo
cd "$raiz/tests/IntegradorA3.Tests/bin/Debug/net48"
MONO_IOMAP=all xvfb-run -a mono IntegradorA3.Tests.exe
