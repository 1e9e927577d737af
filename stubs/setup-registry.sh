#!/bin/sh
# Stand-in for a simulator install: writes the two registry values AIFP2 reads through
# Microsoft.Win32.Registry (LocalMachine) when it runs under Mono:
#   HKLM\SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\9.0   "EXE Path"  = <this folder>/FS9
#   HKLM\SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\10.0  "SetupPath" = <this folder>/FSX
# Mono keeps LocalMachine as a folder tree with one values.xml per key, under
# $MONO_REGISTRY_PATH/LocalMachine, or /etc/mono/registry/LocalMachine if that variable is unset.
# Mono stores key folder names in lower case. The values are absolute Linux paths ("/..."): with
# MONO_IOMAP=all, Mono turns the "\" the program appends into "/" only for rooted paths.
set -eu

# The stand-in folders are those beside this script, or the folder given as the first argument.
stubs=${1:-$(cd "$(dirname "$0")" && pwd -P)}
key="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/microsoft games/flight simulator"

xml() { printf '%s' "$1" | sed -e 's/&/\&amp;/g' -e 's/</\&lt;/g' -e 's/>/\&gt;/g' -e 's/"/\&quot;/g'; }

# write VERSION NAME VALUE: replaces values.xml of that key with a single string value
write() {
    mkdir -p "$key/$1"
    printf '<values>\n<value name="%s"\ntype="string">%s</value>\n</values>\n' \
        "$(xml "$2")" "$(xml "$3")" > "$key/$1/values.xml"
    echo "$key/$1/values.xml: $2 = $3"
}

write 9.0 "EXE Path" "$stubs/FS9"
write 10.0 "SetupPath" "$stubs/FSX"
