#!/bin/bash
# Makes <outdir>/EPOSCoreInstall.zip, the stand-in for EPOSCore's installer download:
# EPOSCoreInstall/setup.exe (stubs/EPOSCoreSetup) and, beside it, the EPOSCore stand-in's program
# folder (with whatever settings files are in it) as EPOSCoreInstall/EPOSCore.
# Usage: stubs/EPOSCore/installer.sh <outdir>
set -e
here="$(cd "$(dirname "$0")" && pwd)"
out="$(realpath -m "$1")"
dotnet build "$here/EPOSCore.vbproj" -nologo -v q -clp:ErrorsOnly >/dev/null
dotnet build "$here/../EPOSCoreSetup/EPOSCoreSetup.vbproj" -nologo -v q -clp:ErrorsOnly >/dev/null
work="$(mktemp -d)"
mkdir -p "$work/EPOSCoreInstall" "$out"
cp "$here/../EPOSCoreSetup/bin/Debug/net48/setup.exe" "$work/EPOSCoreInstall/"
cp -r "$here/bin/Debug/net48" "$work/EPOSCoreInstall/EPOSCore"
rm -f "$out/EPOSCoreInstall.zip"
(cd "$work" && python3 -m zipfile -c "$out/EPOSCoreInstall.zip" EPOSCoreInstall)
rm -rf "$work"
