#!/usr/bin/env python3
"""Stand-in for the Cipherlab CL8000 data terminal in its cradle on a serial port, for
FenvoTia's CipherlabUtility. It makes a pseudo-terminal and links it at PORT (the program opens
COM<n> in its folder). Asked "UPLOAD", it sends the records it holds, one "barcode,quantity" line
each, then "END". The records are the lines of RECORDS (read at each upload; a missing file holds
none).
Usage: cipherlab.py RECORDS PORT"""
import os, sys, tty

records, port = sys.argv[1], sys.argv[2]
master, slave = os.openpty()
tty.setraw(slave)
if os.path.lexists(port):
    os.remove(port)
os.symlink(os.ttyname(slave), port)
buf = b""
try:
    while True:
        data = os.read(master, 1024)
        if not data:
            break
        buf += data
        while b"\n" in buf:
            line, buf = buf.split(b"\n", 1)
            if line.strip() == b"UPLOAD":
                rows = open(records).read().split() if os.path.exists(records) else []
                os.write(master, "".join(r + "\r\n" for r in rows).encode() + b"END\r\n")
finally:
    os.remove(port)
