-- detail.mdb: the biology nomenclature TNB ([general] basedetail).
-- Plain SQL (SQLite). Jet types by name: LONG, SHORT, BYTE, DOUBLE, CURRENCY, DATETIME, BIT (a Yes/No, false until set), TEXT, MEMO;
-- an INTEGER PRIMARY KEY AUTOINCREMENT is a Jet counter.

CREATE TABLE tnb (
  code LONG,
  coefficientb DOUBLE
);
