#!/bin/bash
# Packs src/ into the catalogue pair 01.cat / 01.dat.
# 01.cat: one line per file, "<path> <size> <timestamp> <md5>", in sorted path order.
# 01.dat: the files' bytes concatenated in the same order.
# The timestamp is a fixed token so that repacking gives the same output.
set -e
cd "$(dirname "$0")"
: > 01.cat
: > 01.dat
for p in $(cd src && find . -type f | sed 's|^\./||' | LC_ALL=C sort); do
  f="src/$p"
  if LC_ALL=C grep -q '[^ -~]' <(tr -d '\n' < "$f") || grep -q '<!--' "$f"; then
    echo "pack.sh: $f has a non-ASCII byte, a tab/CR or a comment" >&2; exit 1
  fi
  echo "$p $(stat -c %s "$f") 1700000000 $(md5sum < "$f" | cut -d' ' -f1)" >> 01.cat
  cat "$f" >> 01.dat
done
