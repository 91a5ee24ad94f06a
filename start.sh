#!/bin/sh
# Builds the installer and starts it under Mono with its stand-ins from stubs/: the drives are the
# files of $DEVICES, the images are served from $IMAGES on 127.0.0.1:$PORT and reached through
# http_proxy, and stubs/ comes first on PATH for xdg-open. Relative folders are taken from here.
set -e
cd "$(dirname "$0")"
root=$PWD
mkdir -p "${DEVICES:=devices}" "${IMAGES:=images}"
DEVICES=$(realpath "$DEVICES")
IMAGES=$(realpath "$IMAGES")
PORT=${PORT:-8080}
dotnet build src -nologo -v q
dotnet build stubs/ImageServer -nologo -v q
mono stubs/ImageServer/bin/Debug/net48/ImageServer.exe "$IMAGES" "$PORT" &
server=$!
trap 'kill $server' EXIT
# The program reads and writes its images in the current folder: its own.
cd src/bin/Debug/net48
PATH="$root/stubs:$PATH" USBIT32_DEVICES="$DEVICES" http_proxy="http://127.0.0.1:$PORT" mono Parititioner.exe
