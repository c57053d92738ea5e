#!/usr/bin/env bash
# Lays the built programs out as one installation in the folder given (build the solution first):
#   <folder>/DotNet   Kostenplanung, AdressManager, bpEleStarter, BPNET_MDI_lesenLB and Druck.Net with
#                     their libraries, where GetEXEmitPfad looks for them, and the one AldeTra.INI that
#                     they all read, with PROGRAMM=<folder>;
#   <folder>/AldeTra  the data folders that this AldeTra.INI names (made empty; data already there stays).
# Usage: bash install.sh <folder>
set -euo pipefail
repo="$(cd "$(dirname "$0")" && pwd)"
[ $# -eq 1 ] || { echo "usage: bash install.sh <folder>" >&2; exit 1; }
mkdir -p "$1/DotNet"
target="$(cd "$1" && pwd)"
# The programs share their libraries; where two carry one in different versions, the later one's
# stays, so Kostenplanung (which has the most) comes last.
for program in 042_QualeviaAldeTraAdressManagerStan 016_bpEleStarter 058_QualeviaAldeTraBPNETMDIlesenLB 032_DruckNET 012_QualeviaAldeTraKostenplanung; do
  bin="$repo/$program/src/bin/Debug"
  [ -d "$bin" ] || { echo "$bin is missing: build first (dotnet build Enterprise.sln)" >&2; exit 1; }
  for file in "$bin"/*; do
    # Each program's own AldeTra.INI and data folders stay behind: the installation has one of each.
    case "$(basename "$file")" in AldeTra | AldeTra.INI) continue ;; esac
    cp -r "$file" "$target/DotNet/"
  done
done
# The MDI reader under the name GetEXEmitPfad gives it.
ln -sf QualeviaAldeTraBPNETMDIlesenLB.exe "$target/DotNet/BPNET_MDI_lesenLB.exe"
ln -sf QualeviaAldeTraBPNETMDIlesenLB.exe.config "$target/DotNet/BPNET_MDI_lesenLB.exe.config"
[ -f "$target/DotNet/AldeTra.INI" ] || sed '/^;/!s#{bin}#'"$target"'#g' "$repo/config/AldeTra.INI" > "$target/DotNet/AldeTra.INI"
sed -n 's#^[^;=]*=\('"$target"'/.*\)#\1#p' "$target/DotNet/AldeTra.INI" | tr -d '\r' | xargs -d '\n' -r mkdir -p
echo "Installed in $target: programs and AldeTra.INI in $target/DotNet, data in $target/AldeTra"
