#!/bin/bash
# Starts ChangeFXCADLic (Debug build) under Mono, e.g. "stubs/start-ChangeFXCADLic.sh Release=2023".
# The run folder ($RUN_DIR, default /tmp/ChangeFXCADLic-run) holds the licensing helper stand-in where
# Form1 looks for it: real folders, and beside them a link named with backslashes (see NOTES.md).
# The helper's products.txt is copied there once; runs change that copy. The explorer.exe stand-in
# goes into the run folder, the working directory, where Mono finds it.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
run=${RUN_DIR:-/tmp/ChangeFXCADLic-run}
helper="$run/Autodesk Shared/AdskLicensing/Current/helper"
built="$top/stubs/AdskLicensingInstHelper/bin/Debug/net48"
mkdir -p "$helper"
cp "$built/AdskLicensingInstHelper.exe" "$helper/"
cp -n "$built/products.txt" "$helper/"
chmod +x "$helper/AdskLicensingInstHelper.exe"
ln -sfn "Autodesk Shared/AdskLicensing/Current/helper" "$run/Autodesk Shared\\AdskLicensing\\Current\\helper"
cp "$top/stubs/explorer/bin/Debug/net48/explorer.exe" "$run/"
cd "$run"
exec mono "$top/001_ChangeFXCADLic/src/bin/Debug/net48/ChangeFXCADLic.exe" "$@"
