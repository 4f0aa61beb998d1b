#!/usr/bin/env python3
"""SQL Server stand-in (not SQL Server): a small TDS 7.4 server on 127.0.0.1:1433.

It speaks the part of the TDS protocol that Mono's System.Data.SqlClient uses (pre-login,
login, SQL batches, the sp_executesql RPC of parameterised commands, transactions, errors
and result sets) and hands every statement to Python's sqlite3, one in-memory database per
db/NAME.sql file of the project (the database name of the connection string picks it).
Only the T-SQL that the program sends and sqlite lacks is rewritten (see rewrite()).

    python3 tds_server.py DB_DIR [NAME=OTHER ...]

NAME=OTHER makes database NAME another name of database OTHER (the same data).
"""
import calendar
import datetime
import decimal
import os
import re
import socketserver
import sqlite3
import struct
import sys
import threading

LOCK = threading.RLock()
DATABASES = {}


# ---------------------------------------------------------------- sqlite side
class SmallInt(int): pass
class TinyInt(int): pass
class Bit(int): pass
class Float(float): pass  # a float column; other floats come from arithmetic on money


def _parse_date(text):
    text = text.strip()
    for fmt in ("%Y-%m-%d %H:%M:%S", "%Y-%m-%d %H:%M:%S.%f", "%Y-%m-%d", "%m/%d/%Y %I:%M:%S %p",
                "%m/%d/%Y %H:%M:%S", "%m/%d/%Y %I:%M %p", "%m/%d/%Y %H:%M", "%m/%d/%Y"):
        try:
            return datetime.datetime.strptime(text, fmt)
        except ValueError:
            pass
    if re.search(r"[AP]M$", text, re.I):  # "00:00:00AM": a 24-hour time with a stray AM/PM
        return _parse_date(re.sub(r"\s*[AP]M$", "", text, flags=re.I))
    return None


def _number(b):
    text = b.decode().strip().lower()
    return {"true": 1, "false": 0}.get(text) if text in ("true", "false") else int(float(text))


sqlite3.register_converter("smallint", lambda b: SmallInt(_number(b)))
sqlite3.register_converter("tinyint", lambda b: TinyInt(_number(b)))
sqlite3.register_converter("bit", lambda b: Bit(_number(b) != 0))
for _name in ("money", "smallmoney", "decimal", "numeric"):
    sqlite3.register_converter(_name, lambda b: decimal.Decimal(b.decode()))
sqlite3.register_converter("float", lambda b: Float(b))
sqlite3.register_converter("datetime", lambda b: _parse_date(b.decode()) or b.decode())
sqlite3.register_converter("smalldatetime", lambda b: _parse_date(b.decode()) or b.decode())
sqlite3.register_adapter(decimal.Decimal, float)
sqlite3.register_adapter(datetime.datetime, lambda d: d.strftime("%Y-%m-%d %H:%M:%S"))


def _date_arg(value):
    if isinstance(value, datetime.datetime):
        return value
    return _parse_date(str(value)) if value is not None else None


def _week(d):
    jan1 = d.replace(month=1, day=1)
    return (d.timetuple().tm_yday + (jan1.weekday() + 1) % 7 - 1) // 7 + 1


_PARTS = {"year": "year", "yy": "year", "yyyy": "year", "quarter": "quarter", "qq": "quarter", "q": "quarter",
          "month": "month", "mm": "month", "m": "month", "dayofyear": "dy", "dy": "dy", "y": "dy",
          "day": "day", "dd": "day", "d": "day", "week": "week", "wk": "week", "ww": "week",
          "weekday": "weekday", "dw": "weekday", "hour": "hour", "hh": "hour", "minute": "minute",
          "mi": "minute", "n": "minute", "second": "second", "ss": "second", "s": "second"}


def datepart(part, value):
    d = _date_arg(value)
    if d is None:
        return None
    part = _PARTS[part.lower()]
    if part == "quarter":
        return (d.month - 1) // 3 + 1
    if part == "dy":
        return d.timetuple().tm_yday
    if part == "week":
        return _week(d)
    if part == "weekday":
        return (d.weekday() + 1) % 7 + 1
    return getattr(d, part)


def datename(part, value):
    d = _date_arg(value)
    if d is None:
        return None
    key = _PARTS[part.lower()]
    if key == "month":
        return calendar.month_name[d.month]
    if key == "weekday":
        return calendar.day_name[d.weekday()]
    return str(datepart(part, d))


def open_database(path):
    con = sqlite3.connect(":memory:", detect_types=sqlite3.PARSE_DECLTYPES, isolation_level=None,
                          check_same_thread=False)
    con.create_function("DATEPART", 2, datepart)
    con.create_function("DATENAME", 2, datename)
    con.create_function("GETDATE", 0, lambda: datetime.datetime.now().strftime("%Y-%m-%d %H:%M:%S"))
    with open(path, encoding="utf-8") as f:
        con.executescript(f.read())
    return con


def load_databases(db_dir):
    for name in sorted(os.listdir(db_dir)):
        if name.endswith(".sql"):
            DATABASES[name[:-4].lower()] = open_database(os.path.join(db_dir, name))


# ---------------------------------------------------------------- T-SQL rewriting
_TOKENS = re.compile(r"('(?:[^']|'')*')|(\[[^\]]*\])|([^'\[]+)", re.S)
_DATE_LITERAL = re.compile(r"^\d{1,2}/\d{1,2}/\d{4}( \d{1,2}:\d{2}(:\d{2})?( ?[AP]M)?)?$", re.I)


def _rewrite_code(code):
    code = re.sub(r"\bINSERT\s+(?!INTO\b)", "INSERT INTO ", code, flags=re.I)
    code = re.sub(r"\bTOP\s+100\s+PERCENT\b", "", code, flags=re.I)
    code = re.sub(r"\b(DATEPART|DATENAME)\s*\(\s*(\w+)\s*,", r"\1('\2',", code, flags=re.I)
    code = re.sub(r"\bSUBSTRING\s*\(", "SUBSTR(", code, flags=re.I)
    code = re.sub(r"\bISNULL\s*\(", "IFNULL(", code, flags=re.I)
    code = re.sub(r"\bLEN\s*\(", "LENGTH(", code, flags=re.I)
    code = re.sub(r"\bdbo\.", "", code, flags=re.I)
    code = re.sub(r"\bAS\s+N?VARCHAR\b(\s*\(\s*\d+\s*\))?", "AS TEXT", code, flags=re.I)
    code = re.sub(r"(?<![@\w])@(\w+)", lambda m: "@" + m.group(1).lower(), code)
    code = re.sub(r"(?<!\w)N$", "", code)
    return code


def rewrite(sql, identity=None):
    parts = []
    for literal, bracket, code in _TOKENS.findall(sql):
        if literal:
            inner = literal[1:-1]
            date = _DATE_LITERAL.match(inner) and _parse_date(re.sub(r"\s*([AP]M)$", r" \1", inner.upper()))
            if date:
                literal = "'" + date.strftime("%Y-%m-%d %H:%M:%S") + "'"
            parts.append(("lit", literal))
        elif bracket:
            parts.append(("code", '"' + bracket[1:-1] + '"'))
        else:
            code = _rewrite_code(code)
            if identity is not None:
                code = re.sub(r"@@IDENTITY\b|\bSCOPE_IDENTITY\s*\(\s*\)", str(identity), code, flags=re.I)
            parts.append(("code", code))
    # '+' next to a string literal is T-SQL string concatenation (a number in quotes is added)
    def text_literal(j):
        return 0 <= j < len(parts) and parts[j][0] == "lit" and not re.match(r"^'-?[\d.]+'$", parts[j][1])
    out = []
    for i, (kind, text) in enumerate(parts):
        if kind == "code":
            if text_literal(i - 1):
                text = re.sub(r"^(\s*)\+", r"\1||", text)
            if text_literal(i + 1):
                text = re.sub(r"\+(\s*)$", r"||\1", text)
        out.append(text)
    return "".join(out)


def split_statements(sql):
    """Splits a batch on ';' and before each statement keyword that starts a new statement."""
    stmts, current = [], []
    for literal, bracket, code in _TOKENS.findall(sql):
        if code:
            pieces = re.split(r";|(?=\b(?:SELECT|INSERT|UPDATE|DELETE)\b)", code, flags=re.I)
            for j, piece in enumerate(pieces):
                if j > 0:
                    stmts.append("".join(current))
                    current = []
                current.append(piece)
        else:
            current.append(literal or bracket)
    stmts.append("".join(current))
    merged = []
    for s in stmts:
        # a SELECT inside parentheses or after UNION/INSERT ... belongs to the previous statement
        if merged and (merged[-1].count("(") > merged[-1].count(")") or
                       re.search(r"\b(UNION(\s+ALL)?|INSERT\s+(INTO\s+)?\w+(\s*\([^)]*\))?)\s*$", merged[-1], re.I)):
            merged[-1] += s
        else:
            merged.append(s)
    return [s for s in merged if s.strip()]


# ---------------------------------------------------------------- TDS encoding
def b_varchar(s):
    data = s.encode("utf-16-le")
    return bytes([len(s)]) + data


def us_varchar(s):
    return struct.pack("<H", len(s)) + s.encode("utf-16-le")


COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])
EPOCH = datetime.datetime(1900, 1, 1)


def env_change(kind, new, old):
    body = bytes([kind]) + new + old
    return b"\xE3" + struct.pack("<H", len(body)) + body


def done(token, status, count=0, cmd=0xC1):
    return bytes([token]) + struct.pack("<HHQ", status, cmd, count)


def error_token(number, message, severity=16):
    body = struct.pack("<iBB", number, 1, severity) + us_varchar(message) + b_varchar("SQLSTANDIN") + \
        b_varchar("") + struct.pack("<i", 1)
    return b"\xAA" + struct.pack("<H", len(body)) + body


def column_kind(values):
    kinds = set()
    for v in values:
        if v is None:
            continue
        if isinstance(v, Bit) or isinstance(v, bool):
            kinds.add("bit")
        elif isinstance(v, TinyInt):
            kinds.add("tinyint")
        elif isinstance(v, SmallInt):
            kinds.add("smallint")
        elif isinstance(v, int):
            kinds.add("bigint" if not -2 ** 31 <= v < 2 ** 31 else "int")
        elif isinstance(v, Float):
            kinds.add("float")
        elif isinstance(v, (decimal.Decimal, float)):
            kinds.add("money")
        elif isinstance(v, datetime.datetime):
            kinds.add("datetime")
        elif isinstance(v, bytes):
            kinds.add("binary")
        else:
            kinds.add("text")
    if len(kinds) == 1:
        return kinds.pop()
    if kinds and kinds <= {"int", "bigint", "smallint", "tinyint", "bit"}:
        return "bigint" if "bigint" in kinds else "int"
    if kinds and kinds <= {"int", "bigint", "smallint", "tinyint", "bit", "float", "money"}:
        return "float"
    return "text"


_INT_SIZES = {"bit": 1, "tinyint": 1, "smallint": 2, "int": 4, "bigint": 8}


def column_metadata(names, kinds):
    out = b"\x81" + struct.pack("<H", len(names))
    for name, kind in zip(names, kinds):
        out += struct.pack("<IH", 0, 0x0001)  # user type, flags: nullable
        if kind == "bit":
            out += b"\x68\x01"
        elif kind in _INT_SIZES:
            out += bytes([0x26, _INT_SIZES[kind]])
        elif kind == "money":
            out += b"\x6E\x08"
        elif kind == "float":
            out += b"\x6D\x08"
        elif kind == "datetime":
            out += b"\x6F\x08"
        elif kind == "binary":
            out += b"\xA5\xFF\xFF"
        else:
            out += b"\xE7\xFF\xFF" + COLLATION
        out += b_varchar(name or "")
    return out


def plp(data):
    if data is None:
        return b"\xFF" * 8
    return struct.pack("<QI", len(data), len(data)) + data + b"\x00\x00\x00\x00" if data else \
        struct.pack("<Q", 0) + b"\x00\x00\x00\x00"


def encode_value(kind, v):
    if kind in ("text", "binary"):
        if v is None:
            return plp(None)
        if kind == "binary":
            return plp(bytes(v))
        if isinstance(v, datetime.datetime):
            v = v.strftime("%Y-%m-%d %H:%M:%S")
        elif isinstance(v, float) and v == int(v):
            v = int(v)
        return plp(str(v).encode("utf-16-le"))
    if v is None:
        return b"\x00"
    if kind == "bit":
        return b"\x01" + bytes([1 if v else 0])
    if kind in _INT_SIZES:
        size = _INT_SIZES[kind]
        return bytes([size]) + int(v).to_bytes(size, "little", signed=kind != "tinyint")
    if kind == "money":
        n = int((decimal.Decimal(str(v)) * 10000).to_integral_value())
        return b"\x08" + struct.pack("<iI", n >> 32, n & 0xFFFFFFFF)
    if kind == "float":
        return b"\x08" + struct.pack("<d", float(v))
    if kind == "datetime":
        delta = v - EPOCH
        ticks = round((delta.seconds + delta.microseconds / 1e6) * 300)
        return b"\x08" + struct.pack("<iI", delta.days, ticks)
    raise ValueError(kind)


def result_set(names, rows):
    kinds = [column_kind([r[i] for r in rows]) for i in range(len(names))]
    out = bytearray(column_metadata(names, kinds))
    for row in rows:
        out += b"\xD1"
        for kind, v in zip(kinds, row):
            out += encode_value(kind, v)
    return bytes(out)


# ---------------------------------------------------------------- TDS decoding (RPC parameters)
class Reader:
    def __init__(self, data, pos=0):
        self.data, self.pos = data, pos

    def take(self, n):
        chunk = self.data[self.pos:self.pos + n]
        self.pos += n
        return chunk

    def u8(self):
        return self.take(1)[0]

    def u16(self):
        return struct.unpack("<H", self.take(2))[0]

    def u32(self):
        return struct.unpack("<I", self.take(4))[0]

    def b_varchar(self):
        return self.take(self.u8() * 2).decode("utf-16-le")

    def plp(self):
        total = struct.unpack("<Q", self.take(8))[0]
        if total == 0xFFFFFFFFFFFFFFFF:
            return None
        data = bytearray()
        while True:
            n = self.u32()
            if n == 0:
                return bytes(data)
            data += self.take(n)


def read_param(r):
    name = r.b_varchar()
    r.u8()  # status flags
    t = r.u8()
    if t in (0x26, 0x68, 0x6D, 0x6E, 0x6F, 0x24):  # INTN BITN FLTN MONEYN DATETIMN GUID
        r.u8()
        n = r.u8()
        raw = r.take(n)
        if n == 0:
            return name, None
        if t == 0x26:
            return name, int.from_bytes(raw, "little", signed=n > 1)
        if t == 0x68:
            return name, raw[0]
        if t == 0x6D:
            return name, struct.unpack("<d" if n == 8 else "<f", raw)[0]
        if t == 0x6E:
            hi, lo = struct.unpack("<iI", raw) if n == 8 else (0, 0)
            value = hi << 32 | lo if n == 8 else struct.unpack("<i", raw)[0]
            return name, decimal.Decimal(value) / 10000
        if t == 0x6F:
            days, ticks = struct.unpack("<iI", raw) if n == 8 else struct.unpack("<HH", raw)
            if n == 4:
                return name, EPOCH + datetime.timedelta(days=days, minutes=ticks)
            return name, EPOCH + datetime.timedelta(days=days, seconds=ticks / 300)
        return name, raw.hex()
    if t in (0x6A, 0x6C):  # DECIMALN NUMERICN
        r.u8()
        r.u8()
        scale = r.u8()
        n = r.u8()
        if n == 0:
            return name, None
        sign = r.u8()
        value = int.from_bytes(r.take(n - 1), "little")
        return name, decimal.Decimal(value if sign else -value).scaleb(-scale)
    if t in (0x2A, 0x28, 0x2B):  # DATETIME2N DATEN DATETIMEOFFSETN
        scale = r.u8() if t != 0x28 else 0
        n = r.u8()
        if n == 0:
            return name, None
        raw = r.take(n)
        tlen = n - 3 - (2 if t == 0x2B else 0)
        ticks = int.from_bytes(raw[:tlen], "little")
        days = int.from_bytes(raw[tlen:tlen + 3], "little")
        return name, datetime.datetime(1, 1, 1) + datetime.timedelta(days=days, seconds=ticks / 10 ** scale)
    if t in (0xE7, 0xEF, 0xA7, 0xAF, 0xA5, 0xAD):  # NVARCHAR NCHAR VARCHAR CHAR VARBINARY BINARY
        maxlen = r.u16()
        if t not in (0xA5, 0xAD):
            r.take(5)
        raw = r.plp() if maxlen == 0xFFFF else (lambda n: None if n == 0xFFFF else r.take(n))(r.u16())
        if raw is None:
            return name, None
        if t in (0xA5, 0xAD):
            return name, raw
        return name, raw.decode("utf-16-le" if t in (0xE7, 0xEF) else "latin-1")
    if t in (0x63, 0x23):  # NTEXT TEXT
        r.u32()
        r.take(5)
        n = r.u32()
        if n == 0xFFFFFFFF:
            return name, None
        return name, r.take(n).decode("utf-16-le" if t == 0x63 else "latin-1")
    raise ValueError("parameter type 0x%02x not handled" % t)


# ---------------------------------------------------------------- sessions
class Session(socketserver.BaseRequestHandler):
    def setup(self):
        self.db = None
        self.identity = None
        self.tran = 0
        self.packet_size = 4096

    def read_message(self):
        data, kind = bytearray(), None
        while True:
            header = self._read_exact(8)
            if header is None:
                return None, None
            kind, status, length = header[0], header[1], struct.unpack(">H", header[2:4])[0]
            data += self._read_exact(length - 8)
            if status & 0x01:
                return kind, bytes(data)

    def _read_exact(self, n):
        buf = bytearray()
        while len(buf) < n:
            chunk = self.request.recv(n - len(buf))
            if not chunk:
                return None
            buf += chunk
        return bytes(buf)

    def send(self, payload, kind=0x04):
        size = self.packet_size - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b""]
        for i, chunk in enumerate(chunks):
            last = i == len(chunks) - 1
            header = struct.pack(">BBHHBB", kind, 1 if last else 0, len(chunk) + 8, 0, (i + 1) % 256, 0)
            self.request.sendall(header + chunk)

    def handle(self):
        while True:
            kind, data = self.read_message()
            if kind is None:
                return
            try:
                if kind == 0x12:
                    self.prelogin()
                elif kind == 0x10:
                    self.login(data)
                elif kind == 0x01:
                    self.batch(data)
                elif kind == 0x03:
                    self.rpc(data)
                elif kind == 0x0E:
                    self.transaction(data)
                elif kind == 0x06:
                    self.send(done(0xFD, 0x20))
            except Exception as exc:  # report to the client as a SQL error
                self.send(error_token(50000, str(exc)) + done(0xFD, 0x02))

    def prelogin(self):
        options = [(0, bytes([15, 0, 0x07, 0xD0, 0, 0])), (1, b"\x02"), (2, b"\x00"), (3, b""), (4, b"\x00")]
        offset = 5 * len(options) + 1
        head, body = b"", b""
        for token, value in options:
            head += struct.pack(">BHH", token, offset + len(body), len(value))
            body += value
        self.send(head + b"\xFF" + body)

    def login(self, data):
        def field(pos):
            off, length = struct.unpack("<HH", data[pos:pos + 4])
            return data[off:off + 2 * length].decode("utf-16-le")
        self.packet_size = max(512, min(32767, struct.unpack("<I", data[8:12])[0] or 4096))
        name = field(68) or "master"
        if name.lower() not in DATABASES:
            self.send(error_token(4060, 'Cannot open database "%s" requested by the login.' % name, 11) +
                      done(0xFD, 0x02))
            return
        self.db = name.lower()
        ack_body = b"\x01" + bytes([0x74, 0x00, 0x00, 0x04]) + b_varchar("SQL Stand-in") + bytes([15, 0, 0, 0])
        out = env_change(1, b_varchar(name), b_varchar("master"))
        out += env_change(7, bytes([5]) + COLLATION, b"\x00")
        out += env_change(4, b_varchar(str(self.packet_size)), b_varchar(str(self.packet_size)))
        out += b"\xAD" + struct.pack("<H", len(ack_body)) + ack_body
        out += done(0xFD, 0)
        self.send(out)

    @staticmethod
    def skip_headers(data):
        if len(data) >= 4:
            total = struct.unpack("<I", data[:4])[0]
            if 4 <= total <= len(data) and total >= 22:
                return total
        return 0

    def batch(self, data):
        sql = data[self.skip_headers(data):].decode("utf-16-le")
        self.send(self.execute(sql, {}, in_proc=False))

    def rpc(self, data):
        r = Reader(data, self.skip_headers(data))
        n = r.u16()
        proc = r.u16() if n == 0xFFFF else r.take(2 * n).decode("utf-16-le")
        r.u16()  # option flags
        params = []
        while r.pos < len(data):
            params.append(read_param(r))
        if proc in (10, "sp_executesql"):
            sql = params[0][1]
            values = {p[0].lstrip("@").lower(): p[1] for p in params[2:]}
        else:
            sql = "EXEC " + str(proc)
            values = {}
        self.send(self.execute(sql, values, in_proc=True) + done(0xFE, 0))

    def transaction(self, data):
        r = Reader(data, self.skip_headers(data))
        request = r.u16()
        with LOCK:
            con = DATABASES[self.db]
            if request == 5:
                self.tran += 1
                con.execute("SAVEPOINT s%d_%d" % (id(self), self.tran))
                out = env_change(8, bytes([8]) + struct.pack("<Q", id(self) * 100 + self.tran), b"\x00")
            else:
                name = "s%d_%d" % (id(self), self.tran)
                try:
                    if request == 8:
                        con.execute("ROLLBACK TO " + name)
                    con.execute("RELEASE " + name)
                except sqlite3.OperationalError:
                    pass
                descriptor = struct.pack("<Q", id(self) * 100 + self.tran)
                self.tran = max(0, self.tran - 1)
                out = env_change(9 if request == 7 else 10, b"\x00", bytes([8]) + descriptor)
        self.send(out + done(0xFD, 0))

    def execute(self, sql, params, in_proc):
        out = bytearray()
        statements = split_statements(sql)
        done_token = 0xFF if in_proc else 0xFD
        with LOCK:
            con = DATABASES[self.db]
            for i, stmt in enumerate(statements):
                more = 0x01 if i < len(statements) - 1 or in_proc else 0
                text = stmt.strip()
                if re.match(r"SET\s+NOCOUNT|SET\s+\w+\s+(ON|OFF)\b", text, re.I):
                    out += done(done_token, more)
                    continue
                try:
                    cur = con.execute(rewrite(text, self.identity),
                                      {k: self.bind(v) for k, v in params.items()})
                    if cur.description:
                        rows = cur.fetchall()
                        out += result_set([d[0] for d in cur.description], rows)
                        out += done(done_token, more | 0x10, len(rows))
                    else:
                        if re.match(r"INSERT\b", text, re.I):
                            self.identity = con.execute("SELECT last_insert_rowid()").fetchone()[0]
                        out += done(done_token, more | 0x10, max(cur.rowcount, 0), 0xC3)
                except (sqlite3.Error, ValueError, KeyError) as exc:
                    out += error_token(50000, "%s [%s]" % (exc, text[:200]))
                    out += done(done_token, 0x02 | (0x01 if in_proc else 0))
                    return bytes(out)
        if not in_proc and statements == []:
            out += done(0xFD, 0)
        return bytes(out)

    @staticmethod
    def bind(value):
        if isinstance(value, str) and re.match(r"^(\d{1,2}/\d{1,2}/\d{4}|\d{4}-\d{2}-\d{2})[ T\d:.APM]*$", value, re.I):
            value = _parse_date(value.replace("T", " ")) or value  # SQL Server reads date text as a date
        if isinstance(value, datetime.datetime):
            return value.strftime("%Y-%m-%d %H:%M:%S")
        if isinstance(value, decimal.Decimal):
            return float(value)
        return value


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True


if __name__ == "__main__":
    load_databases(sys.argv[1])
    port = 1433
    with Server(("127.0.0.1", port), Session) as server:
        print("SQL Server stand-in on 127.0.0.1:%d, databases: %s" % (port, ", ".join(sorted(DATABASES))),
              flush=True)
        server.serve_forever()
