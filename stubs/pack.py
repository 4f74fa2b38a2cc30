#!/usr/bin/env python3
"""Stand-in for the generator program that makes a patch: appends the parts 0-6 to the built
part.exe, then the 56-byte table that Form1_Load reads: seven little-endian UInt32 pairs,
len6 off6 len5 off5 ... len0 off0 in file order. An empty part file, or "-", is an absent part
(length 0, offset 0).
Usage: pack.py BUILT_EXE PATCH_EXE PART0 PART1 ... PART6"""
import struct, sys

built, patch, parts = sys.argv[1], sys.argv[2], sys.argv[3:]
if len(parts) != 7:
    sys.exit(__doc__)
data = bytearray(open(built, "rb").read())
table = []
for name in parts:
    part = b"" if name == "-" else open(name, "rb").read()
    table.append((len(part), len(data) if part else 0))
    data += part
for length, offset in reversed(table):
    data += struct.pack("<II", length, offset)
open(patch, "wb").write(data)
