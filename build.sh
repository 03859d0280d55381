#!/usr/bin/env bash
# Builds the site: App.dll with its libraries into web/bin/, and the browser libraries into node_modules/.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v quiet
npm install --no-audit --no-fund --loglevel=error
