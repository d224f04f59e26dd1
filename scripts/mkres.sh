#!/bin/bash
# Wraps a UTF-8 text file into a Win32 .res file as the resource of type 101, id 101, which the
# compiled pages read with ReadStringResource. Usage: mkres.sh TEXT RES
set -e
size=$(wc -c < "$1")
byte() { printf "\\$(printf %03o $(($1 & 255)))"; }
{
  printf '\0\0\0\0\040\0\0\0\377\377\0\0\377\377\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0'
  byte $size; byte $((size >> 8)); byte $((size >> 16)); byte $((size >> 24))
  printf '\040\0\0\0\377\377\145\0\377\377\145\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0'
  cat "$1"
  head -c $(( (4 - size % 4) % 4 )) /dev/zero
} > "$2"
