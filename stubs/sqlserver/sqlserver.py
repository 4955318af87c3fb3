#!/usr/bin/python3
"""Stand-in for SQL Server as System.Data.SqlClient reaches it (ZalneTor's prn_pict).

A plain TDS server (MS-TDS), Python's standard library, on loopback. It answers the SQL Server
Browser's instance query (UDP 1434) with its TCP port; there it takes PRELOGIN (encryption not
supported, so no TLS), LOGIN7 (user and password not checked), SQL batches and RPC calls
(sp_executesql with NVARCHAR, IMAGE/VARBINARY and INT parameters). Each statement runs on the SQLite
catalog file that stubs/ADODB opens for the login's Data Source and catalog,
DATA/<data source, lower case, "\\" as "_">/<catalog>.db (found whatever its case, made when
missing); the answer is DONE with the row count, or an ERROR token for an SQLite error (a parameter
that the statement names and the call does not send is one, as SQL Server refuses an undeclared
variable). No result sets. Usage: sqlserver.py DATA (DATA: what ADODB_DATA names for the ADODB side)
"""
import glob
import os
import socket
import socketserver
import sqlite3
import struct
import sys
import threading

DATA = sys.argv[1]


def packet(payload):
    """One tabular result packet, the last of its message."""
    return struct.pack(">BBHHBB", 4, 1, 8 + len(payload), 0, 1, 0) + payload


def token(kind, body):
    return struct.pack("<BH", kind, len(body)) + body


def bvarchar(text):
    return bytes([len(text)]) + text.encode("utf-16-le")


def done(kind, status, count=0):
    return struct.pack("<BHHQ", kind, status, 0, count)


def catalog(server, name):
    folder = os.path.join(DATA, server.lower().replace("\\", "_"))
    os.makedirs(folder, exist_ok=True)
    for file in glob.glob(os.path.join(folder, "*.db")):
        if os.path.basename(file)[:-3].lower() == name.lower():
            return file
    return os.path.join(folder, name + ".db")


class Reader:
    def __init__(self, data, at=0):
        self.data, self.at = data, at

    def take(self, n):
        self.at += n
        return self.data[self.at - n:self.at]

    def num(self, fmt):
        return struct.unpack("<" + fmt, self.take(struct.calcsize(fmt)))[0]

    def text(self, chars):
        return self.take(2 * chars).decode("utf-16-le")

    def parameter(self):
        """An RPC parameter's name and value: B_VARCHAR name, status, TYPE_INFO, value."""
        name = self.text(self.num("B"))
        self.take(1)
        kind = self.num("B")
        if kind == 0x26:  # INTN
            self.take(1)
            return name, int.from_bytes(self.take(self.num("B")), "little", signed=True)
        if kind in (0xE7, 0xA5):  # NVARCHAR (max length, collation), BIGVARBINARY (max length)
            self.take(7 if kind == 0xE7 else 2)
            size, null = self.num("H"), 0xFFFF
        elif kind == 0x22:  # IMAGE (max length)
            self.take(4)
            size, null = self.num("I"), 0xFFFFFFFF
        else:
            raise ValueError("parameter type 0x%02X is not served" % kind)
        if size == null:
            return name, None
        return name, self.text(size // 2) if kind == 0xE7 else self.take(size)


class Session(socketserver.BaseRequestHandler):
    def receive(self):
        """A client message: its packet type and the payloads of its packets up to the last."""
        kind, payload, status = None, b"", 0
        while not status & 1:
            head = self.request.recv(8, socket.MSG_WAITALL)
            if len(head) < 8:
                return None, None
            kind, status, size = struct.unpack(">BBH", head[:4])
            payload += self.request.recv(size - 8, socket.MSG_WAITALL)
        return kind, payload

    def handle(self):
        while True:
            kind, payload = self.receive()
            if kind is None:
                return
            if kind == 0x12:  # PRELOGIN: VERSION 15.0.2000, ENCRYPTION 2 (not supported), INSTOPT 0 (ours)
                self.request.sendall(packet(bytes.fromhex("000010000601001600010200170001ff" "0f0007d00000" "02" "00")))
            elif kind == 0x10:  # LOGIN7: ServerName and Database by their offset and length
                field = lambda at: Reader(payload, struct.unpack_from("<H", payload, at)[0]).text(
                    struct.unpack_from("<H", payload, at + 2)[0])
                name = field(68)
                db = sqlite3.connect(catalog(field(52), name), isolation_level=None, check_same_thread=False)
                self.request.sendall(packet(
                    token(0xE3, b"\x01" + bvarchar(name) + bvarchar("master"))  # database
                    + token(0xE3, bytes.fromhex("07 05 0904d00034 00"))  # collation Latin1_General_CI_AS
                    + token(0xAD, b"\x01\x74\x00\x00\x04" + bvarchar("Microsoft SQL Server") + b"\x0f\x00\x07\xd0")
                    + done(0xFD, 0)))
            elif kind in (1, 3):  # SQL batch, RPC: after ALL_HEADERS
                r = Reader(payload, struct.unpack_from("<I", payload)[0])
                if kind == 1:
                    sql, values = r.text((len(payload) - r.at) // 2), {}
                else:
                    if r.take(4) != b"\xff\xff\x0a\x00":
                        raise ValueError("only sp_executesql is served")
                    r.take(2)
                    params = []
                    while r.at < len(payload):
                        params.append(r.parameter())
                    sql, values = params[0][1], dict((k[1:], v) for k, v in params[2:])
                end = 0xFD if kind == 1 else 0xFE
                try:
                    self.request.sendall(packet(done(end, 0x10, max(db.execute(sql, values).rowcount, 0))))
                except sqlite3.Error as e:
                    text = str(e)
                    self.request.sendall(packet(token(0xAA, struct.pack("<IBBH", 50000, 1, 16, len(text))
                                                      + text.encode("utf-16-le") + bvarchar("sqlserver")
                                                      + bvarchar("") + struct.pack("<I", 1)) + done(end, 2)))


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True


def browser(port):
    """SQL Server Browser: each instance asked for (0x04 NAME 0x00) is at port."""
    udp = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    udp.bind(("127.0.0.1", 1434))
    while True:
        ask, client = udp.recvfrom(1024)
        if ask[:1] == b"\x04":
            text = ("ServerName;%s;InstanceName;%s;IsClustered;No;Version;15.0.2000.5;tcp;%d;;"
                    % (socket.gethostname(), ask[1:].rstrip(b"\0").decode("ascii"), port)).encode("ascii")
            udp.sendto(b"\x05" + struct.pack("<H", len(text)) + text, client)


tds = Server(("127.0.0.1", 0), Session)
threading.Thread(target=browser, args=(tds.server_address[1],), daemon=True).start()
tds.serve_forever()
