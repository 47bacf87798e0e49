#!/usr/bin/env bash
# Starts SyreVex in its working folder (SYREVEX_DATA, default ~/SyreVexData), which SyreVex takes as the place of
# _Torbenor.xml and of its work files. On first use the folder gets what the installer laid down: the settings from
# the build with the data folder set to this folder, the postal database _MailFile.mdb, the support database
# _hojyo.mdb and an empty list of address databases _MaskList.Ap. Arguments go to SyreVex (/evs, a dropped file);
# a file is handed on relative to that folder, since SyreVex takes an argument that starts with / as a switch.
set -e
exe=$(cd "$(dirname "$0")/src/bin/Debug/net48" && pwd)
dir=${SYREVEX_DATA:-$HOME/SyreVexData}
mkdir -p "$dir"
args=()
for a in "$@"; do [ -f "$a" ] && a=$(realpath --relative-to="$dir" "$a"); args+=("$a"); done
cd "$dir"
dir=$(pwd)
[ -f _Torbenor.xml ] || sed "s|<Data></Data>|<Data>$dir/</Data>|" "$exe/_Torbenor.xml" > _Torbenor.xml
for f in _MailFile.mdb _hojyo.mdb; do [ -f $f ] || cp "$exe/$f" .; done
[ -f _MaskList.Ap ] || : > _MaskList.Ap
MONO_IOMAP=all exec mono "$exe/SyreVex.exe" "${args[@]}"
