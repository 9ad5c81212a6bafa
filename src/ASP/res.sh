#!/bin/sh
# Writes the .res file that holds the page's string resource (name id 101) from its text file.
# Usage: res.sh TEXT OUT. A .res file is an empty 32-byte entry, then the entry with the data.
set -e
n=$(wc -c < "$1")
le32() { printf "\\$(printf %03o $(($1 & 255)))\\$(printf %03o $(($1 >> 8 & 255)))\\$(printf %03o $(($1 >> 16 & 255)))\\$(printf %03o $(($1 >> 24 & 255)))"; }
zeros() { head -c "$1" /dev/zero; }
{
  zeros 4; le32 32; printf '\377\377\000\000\377\377\000\000'; zeros 16
  le32 "$n"; le32 32; printf '\377\377\273\016\377\377\145\000'; zeros 16
  cat "$1"; zeros $(( (4 - n % 4) % 4 ))
} > "$2"
