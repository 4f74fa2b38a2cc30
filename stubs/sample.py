#!/usr/bin/env python3
"""Sample input, made for trying and testing the program: a whole patch's parts 0-6 in DIR/parts
and a matching stand-in game folder in DIR/game. The game's archive has 1541 entries of 4096
bytes, each entry's 4-byte words holding its number; index entries are 12 bytes with the length
in bytes 4-7. The patch grows entry act1=5 to 5000 bytes (two 2048-byte blocks), shrinks act2=7
to 2048 and replaces pic1=9 and pic2=11 (4096 each); the picture is a blank placeholder.
Usage: sample.py DIR"""
import os, struct, sys, zlib

ENTRIES, SIZE = 1541, 4096
out = sys.argv[1]
os.makedirs(out + "/parts", exist_ok=True)
os.makedirs(out + "/game", exist_ok=True)


def write(name, data):
    with open(os.path.join(out, name), "wb") as f:
        f.write(data)


def index(sizes):
    return b"".join(struct.pack("<III", 0, n, 0) for n in sizes)


def png(width, height):
    def chunk(kind, body):
        return struct.pack(">I", len(body)) + kind + body + struct.pack(">I", zlib.crc32(kind + body))
    rows = (b"\0" + b"\xff" * 3 * width) * height
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", width, height, 8, 2, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(rows)) + chunk(b"IEND", b""))


write("game/LINKDATA.IDX", index([SIZE] * ENTRIES))
write("game/LINKDATA.BIN", b"".join(struct.pack("<I", i) * (SIZE // 4) for i in range(ENTRIES)))
sizes = [SIZE] * ENTRIES
sizes[5], sizes[7] = 5000, 2048
write("parts/0.bin", index(sizes))
write("parts/1.bin", "[Shin Sangokumusou 5]\r\nabout=示例补丁[crlf]Sample patch\r\n"
      "act1=5\r\nact2=7\r\npic1=9\r\npic2=11\r\n".encode("utf-8"))
write("parts/2.bin", png(242, 226))
write("parts/3.bin", b"\xa3" * 2048)
write("parts/4.bin", b"\xa4" * 5000)
write("parts/5.bin", b"\xa5" * SIZE)
write("parts/6.bin", b"\xa6" * SIZE)
