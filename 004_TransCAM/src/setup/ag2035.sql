-- ag2035.mdb: the accounting program Ag2035's base, named by the practitioner's options (Paramètres >
-- Options, Ag2035: the link file, chelien) when [general] lienag2035=1. TransCAM reads its table of
-- settings (agfsys: the banks, cle BQE, and the nomenclature of the fees account, cle VNC and code
-- NOMENC) and writes the receipts of each save to ag2035.ag beside it, the file Ag2035 imports.
CREATE TABLE agfsys (
  cle TEXT,
  code TEXT,
  libelle TEXT,
  valeur TEXT
);
