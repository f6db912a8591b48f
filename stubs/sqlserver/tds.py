#!/usr/bin/env python3
"""Stands in for SQL Server: a small TDS server for what TempRecord.Write sends, and no more.

Usage: tds.py DATA_FOLDER PORT [DATABASE SCHEMA_FILE]
Each database is the SQLite file DATA_FOLDER/<name>.db, attached as dbo; DATABASE is made from
SCHEMA_FILE when it does not exist yet. PRELOGIN is answered with no encryption, LOGIN7 opens the
database it names (its SSPI token is not checked: sign-in is not rebuilt), and the RPC
sp_executesql runs its statement with its nvarchar parameters bound by name."""
import os, socketserver, sqlite3, struct, sys

DATA = os.path.abspath(sys.argv[1])
SP_EXECUTESQL = 10
PARAMETER_DEFAULT = 2  # status bit of a parameter that SqlClient sends without a value
NVARCHAR = 0xE7
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # Latin1_General, case-insensitive


def text(data):
    return data.decode("utf-16-le")


def b_varchar(value):
    return bytes([len(value)]) + value.encode("utf-16-le")


def token(kind, body):
    return struct.pack("<BH", kind, len(body)) + body


def done(status=0, count=0):
    return struct.pack("<BHHQ", 0xFD, status, 0, count)


def error(number, message, severity=16):
    body = struct.pack("<iBBH", number, 1, severity, len(message)) + message.encode("utf-16-le")
    return token(0xAA, body + b_varchar("stand-in") + b_varchar("") + struct.pack("<i", 1)) + done(2)


def read_plp(data, pos):
    """A PLP value (an nvarchar(max)): its total length, then chunks up to a zero length."""
    total, = struct.unpack_from("<Q", data, pos)
    pos += 8
    if total == 0xFFFFFFFFFFFFFFFF:
        return None, pos
    value = b""
    while True:
        size, = struct.unpack_from("<I", data, pos)
        value += data[pos + 4:pos + 4 + size]
        pos += 4 + size
        if size == 0:
            return text(value), pos


def read_parameters(data, pos):
    """Name, status and value of each RPC parameter; only nvarchar ones, as TempRecord sends."""
    parameters = []
    while pos < len(data):
        name_length = data[pos]
        name = text(data[pos + 1:pos + 1 + 2 * name_length])
        pos += 1 + 2 * name_length
        status, kind, max_length = struct.unpack_from("<BBH", data, pos)
        if kind != NVARCHAR:
            raise ValueError("The stand-in takes nvarchar parameters only; %s has type 0x%02X." % (name, kind))
        pos += 4 + len(COLLATION)
        if max_length == 0xFFFF:
            value, pos = read_plp(data, pos)
        else:
            size, = struct.unpack_from("<H", data, pos)
            pos += 2
            value = None if size == 0xFFFF else text(data[pos:pos + size])
            pos += 0 if size == 0xFFFF else size
        parameters.append((name, status, value))
    return parameters


class Session(socketserver.StreamRequestHandler):
    def receive(self):
        """One whole message: its packets up to the one marked end of message."""
        kind, message = None, b""
        while True:
            header = self.rfile.read(8)
            if len(header) < 8:
                return None, None
            kind, status, length = struct.unpack(">BBH", header[:4])
            message += self.rfile.read(length - 8)
            if status & 1:
                return kind, message

    def send(self, payload):
        size = 4096 - 8
        for start in range(0, len(payload), size):
            last = start + size >= len(payload)
            part = payload[start:start + size]
            self.wfile.write(struct.pack(">BBHHBB", 4, last, len(part) + 8, 51, 1, 0) + part)

    def handle(self):
        database = None
        while True:
            kind, message = self.receive()
            if kind is None:
                return
            if kind == 0x12:  # PRELOGIN: version 11.0, encryption not supported
                self.send(bytes([0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 0xFF, 11, 0, 0, 0, 0, 0, 2]))
            elif kind == 0x10:
                database = self.login(message)
                if database is None:
                    return
            elif kind == 0x03:
                self.send(self.execute(database, message))
            else:
                self.send(error(50000, "The stand-in does not take TDS messages of type %d." % kind))

    def login(self, message):
        offset, length = struct.unpack_from("<HH", message, 68)
        name = text(message[offset:offset + 2 * length])
        path = os.path.join(DATA, name + ".db")
        if not name or not os.path.isfile(path):
            self.send(error(4060, 'Cannot open database "%s" requested by the login. The login failed.' % name, 11))
            return None
        database = sqlite3.connect(":memory:", isolation_level=None)
        database.execute("ATTACH DATABASE ? AS dbo", (path,))
        acknowledgement = bytes([1, 0x74, 0, 0, 4]) + b_varchar("stand-in") + bytes([11, 0, 0, 0])
        self.send(token(0xE3, bytes([1]) + b_varchar(name) + b_varchar("master"))
                  + token(0xE3, bytes([7, len(COLLATION)]) + COLLATION + bytes([0]))
                  + token(0xAD, acknowledgement) + done())
        return database

    def execute(self, database, message):
        pos = struct.unpack_from("<I", message)[0]  # past ALL_HEADERS
        name_length, procedure = struct.unpack_from("<HH", message, pos)
        if name_length != 0xFFFF or procedure != SP_EXECUTESQL:
            return error(50000, "The stand-in runs sp_executesql only.")
        try:
            (_, _, statement), (_, _, declaration), *arguments = read_parameters(message, pos + 6)
        except ValueError as fault:
            return error(50000, str(fault))
        for name, status, _ in arguments:
            if status & PARAMETER_DEFAULT:
                return error(8178, "The parameterized query '(%s)%s' expects the parameter '%s', which was not supplied."
                             % (declaration, statement, name))
        try:
            count = database.execute(statement, {name[1:]: value for name, _, value in arguments}).rowcount
        except sqlite3.Error as fault:
            missing = str(fault).partition("no such table: ")[2]
            if missing:
                return error(208, "Invalid object name '%s'." % missing)
            return error(50000, str(fault))
        return done(0x10, count)


if len(sys.argv) > 4 and not os.path.exists(os.path.join(DATA, sys.argv[3] + ".db")):
    with open(sys.argv[4]) as schema:
        sqlite3.connect(os.path.join(DATA, sys.argv[3] + ".db")).executescript(schema.read())
socketserver.ThreadingTCPServer.allow_reuse_address = True
socketserver.ThreadingTCPServer(("127.0.0.1", int(sys.argv[2])), Session).serve_forever()
