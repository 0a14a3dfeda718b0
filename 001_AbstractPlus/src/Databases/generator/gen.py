# Writes the database scripts (../<Name>.sql) from items.py (the NAACCR items of the layout),
# naaccrids.py (their XML ids) and schema.py (the tables and seed rows): python3 gen.py
import sys, os
HERE = os.path.dirname(os.path.abspath(__file__))
sys.path.insert(0, HERE)
from items import ITEMS
from naaccrids import IDS

OUT = sys.argv[1] if len(sys.argv) > 1 else os.path.dirname(HERE)
def T(n): return 'TEXT(%d)' % n

def coldef(c, t):
    s = '[%s] %s' % (c, t)
    if t.startswith('TEXT') or t == 'MEMO': s += ' COLLATE NOCASE'
    if t == 'YESNO': s += ' NOT NULL DEFAULT 0'
    if t == 'COUNTER': s = '[%s] INTEGER PRIMARY KEY AUTOINCREMENT' % c
    return s

def table(name, cols, pk=None):
    lines = [coldef(c, t) for c, t in cols]
    if pk: lines.append('PRIMARY KEY (%s)' % ', '.join('[%s]' % p for p in pk))
    out = 'CREATE TABLE [%s] (\n  %s\n);\n' % (name, ',\n  '.join(lines))
    yn = [c for c, t in cols if t == 'YESNO']
    if yn:
        # Jet keeps Yes/No as -1 (True) or 0 (False): whatever is written, store those two.
        sets = ', '.join("[%s] = CASE WHEN [%s] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END" % (c, c) for c in yn)
        for ev in ('INSERT', 'UPDATE'):
            out += 'CREATE TRIGGER [%s_yesno_%s] AFTER %s ON [%s] BEGIN UPDATE [%s] SET %s WHERE rowid = NEW.rowid; END;\n' % (
                name, ev.lower(), ev, name, name, sets)
    return out

def q(v):
    if v is None: return 'NULL'
    if isinstance(v, bool): return '-1' if v else '0'
    if isinstance(v, (int, float)): return str(v)
    return "'" + str(v).replace("'", "''") + "'"

def insert(name, cols, rows):
    return ''.join('INSERT INTO [%s] (%s) VALUES (%s);\n' % (name, ', '.join('[%s]' % c for c in cols), ', '.join(q(v) for v in r)) for r in rows)

exec(open(os.path.join(HERE, 'schema.py')).read())

for db, parts in DBS.items():
    with open(os.path.join(OUT, db + '.sql'), 'w') as f:
        f.write(HEADER % db)
        f.write('BEGIN TRANSACTION;\n\n')
        f.write('\n'.join(parts))
        f.write('\nCOMMIT;\n')
