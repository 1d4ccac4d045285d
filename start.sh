#!/usr/bin/env bash
# Startet SolsaLin auf dieser Maschine gegen die Stand-ins in stubs/ (siehe README.md).
set -e
cd "$(dirname "$0")"
dotnet build SolsaLin.slnx -v q -nologo
Ablage="${SOLSALIN_STANDIN:-$HOME/.solsalin-stand-in}"
mkdir -p "$Ablage"
export LANG=de_DE.UTF-8 MONO_IOMAP=all
export MONO_REGISTRY_PATH="$Ablage/registry"
export OUTLOOK_STANDIN="$Ablage/outlook.xml"
export MONO_HELP_VIEWER="$PWD/stubs/hilfe-anzeigen.sh"
export http_proxy=http://127.0.0.1:8765/
mono stubs/LorvevikVerein/bin/Debug/net48/LorvevikVerein.exe stubs/LorvevikVerein/Beispiel.txt "$Ablage/LORVEVIK-Verein"
mono stubs/UpdateServer/bin/Debug/net48/UpdateServer.exe stubs/UpdateServer/bin/Debug/net48 8765 > "$Ablage/update-server.log" 2>&1 &
trap 'kill $!' EXIT
mono src/bin/Debug/net48/SolsaLin.exe
