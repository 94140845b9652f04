# Stand-in for SQL Server, not SQL Server: a small TDS server on 127.0.0.1:1433 that keeps the data in SQLite
# (stubs/Security.db, made from the schema file given as its argument) and runs every statement there.
# "Exec Name @args" runs the body of that procedure from the schema; every column is answered as NVARCHAR.
import datetime, os, re, socketserver, sqlite3, struct, sys

DB = os.path.join(os.path.dirname(os.path.abspath(__file__)), 'Security.db')
COLLATION = b'\x09\x04\xd0\x00\x34'
SCHEMA = re.split(r'(?im)^GO\s*$', open(sys.argv[1]).read())
PROCS = {}
for part in SCHEMA[1:]:
    m = re.match(r'\s*CREATE\s+PROC(?:EDURE)?\s+(\w+)(.*?)\bAS\b(.*)', part, re.I | re.S)
    PROCS[m[1].lower()] = (re.findall(r'@(\w+)', m[2]), m[3])


def connect():
    db = sqlite3.connect(DB, isolation_level=None)
    db.create_function('GETDATE', 0, lambda: datetime.datetime.now().strftime('%Y-%m-%d %H:%M:%S'))
    return db


def text(s):
    return s.encode('utf-16le')


def b_varchar(s):
    return bytes([len(s)]) + text(s)


def done(token, command, count):
    return struct.pack('<BHHQ', token, 0x10, command, count)


def run(db, sql, params, token):
    m = re.match(r'\s*exec(?:ute)?\s+(\w+)(.*)', sql, re.I | re.S)
    if m:
        names, sql = PROCS[m[1].lower()]
        params = dict(zip(names, (params[a] for a in re.findall(r'@(\w+)', m[2]))))
    cur = db.execute(sql, params)
    if not cur.description:
        return done(token, 0, cur.rowcount)
    rows = cur.fetchall()
    out = b'\x81' + struct.pack('<H', len(cur.description))
    out += b''.join(b'\0\0\0\0\x01\0\xe7\x40\x1f' + COLLATION + b_varchar(d[0]) for d in cur.description)
    for row in rows:
        out += b'\xd1' + b''.join(b'\xff\xff' if v is None else struct.pack('<H', len(text(str(v)))) + text(str(v)) for v in row)
    return out + done(token, 0xc1, len(rows))


class Session(socketserver.StreamRequestHandler):
    def handle(self):
        db = connect()
        while True:
            kind, data = None, b''
            while kind is None or not status & 1:
                head = self.rfile.read(8)
                if len(head) < 8:
                    return
                kind, status, size = struct.unpack('>BBH', head[:4])
                data += self.rfile.read(size - 8)
            if kind == 0x12:  # PRELOGIN: VERSION, and ENCRYPTION not supported
                out = b'\0\0\x0b\0\x06\x01\0\x11\0\x01\xff' + b'\x0b\0\0\0\0\0' + b'\x02'
            elif kind == 0x10:  # LOGIN7: collation ENVCHANGE, LOGINACK, DONE
                ack = b'\x01\x74\0\0\x04' + b_varchar('stand-in') + b'\x01\0\0\0'
                out = b'\xe3\x08\0\x07\x05' + COLLATION + b'\0' + b'\xad' + struct.pack('<H', len(ack)) + ack + done(0xfd, 0, 0)
            elif kind == 1:  # SQL batch: ALL_HEADERS, then the text
                out = run(db, data[int.from_bytes(data[:4], 'little'):].decode('utf-16le'), {}, 0xfd)
            else:  # RPC sp_executesql: statement, declarations, then the arguments
                p, values = int.from_bytes(data[:4], 'little') + 6, []
                while p < len(data):
                    n = data[p]
                    name = data[p + 1:p + 1 + 2 * n].decode('utf-16le')
                    p += 2 * n + 12
                    size = int.from_bytes(data[p - 2:p], 'little')
                    values.append((name[1:], None if size == 0xffff else data[p:p + size].decode('utf-16le')))
                    p += size % 0xffff
                out = run(db, values[0][1], dict(values[2:]), 0xfe)
            for i in range(0, len(out), 4000):
                chunk = out[i:i + 4000]
                self.wfile.write(struct.pack('>BBHHBB', 4, i + 4000 >= len(out), len(chunk) + 8, 0, 1, 0) + chunk)


if not os.path.exists(DB):
    connect().executescript(SCHEMA[0])
socketserver.ThreadingTCPServer.allow_reuse_address = True
socketserver.ThreadingTCPServer(('127.0.0.1', 1433), Session).serve_forever()
