#!/usr/bin/env bash
# Writes the Win32 resource file $2 that holds $1 as the page's string resource (type 0xEBB, id 101),
# which ReadStringResource reads: an empty entry, then a 32-byte header (DataSize, HeaderSize, type,
# name, DataVersion, MemoryFlags, LanguageId, Version, Characteristics), the data, and zeros up to a
# multiple of 4 bytes. The build runs it (App.vbproj).
set -e
n=$(stat -c %s "$1")
le32() { printf '\\x%02x\\x%02x\\x%02x\\x%02x' $(($1 & 255)) $(($1 >> 8 & 255)) $(($1 >> 16 & 255)) $(($1 >> 24 & 255)); }
{
  printf '\x00\x00\x00\x00\x20\x00\x00\x00\xff\xff\x00\x00\xff\xff\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00'
  printf "$(le32 "$n")"'\x20\x00\x00\x00\xff\xff\xbb\x0e\xff\xff\x65\x00\x00\x00\x00\x00\x30\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00\x00'
  cat "$1"
  head -c $(((4 - n % 4) % 4)) /dev/zero
} > "$2"
