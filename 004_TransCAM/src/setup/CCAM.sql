-- CCAM.mdb: the CCAM acts, their tree and key words, and each practitioner's own acts and entries
-- ([general] baseccam of fisiccam.ini or tcsoin.ini).
-- Plain SQL (SQLite). Jet types by name: LONG, SHORT, BYTE, DOUBLE, CURRENCY, DATETIME, BIT (a Yes/No, false until set), TEXT, MEMO;
-- an INTEGER PRIMARY KEY AUTOINCREMENT is a Jet counter.

CREATE TABLE ccam_acte (
  acte TEXT,
  libelle TEXT,
  libelle_court TEXT,
  notes TEXT,
  parent LONG
);
CREATE TABLE ccam_arborescence (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  libelle TEXT,
  libelle_recherche TEXT,
  niveau LONG,
  notes TEXT,
  parent LONG
);
CREATE TABLE CCAM_InfosPraticien (
  CadreRecherche TEXT,
  CaisseExecutant TEXT,
  cleidentps TEXT,
  codeconvention TEXT,
  DefautActivite TEXT,
  DefautPhase TEXT,
  identps TEXT,
  idps LONG,
  NombreMinimumLettres TEXT,
  nomprenom TEXT,
  OptionParDefaut TEXT,
  specialite TEXT
);
CREATE TABLE CCAM_Liste (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  libelle TEXT
);
CREATE TABLE CCAM_MotsCles (
  mc TEXT
);
CREATE TABLE ccam_parametres (
  parametre TEXT,
  valeur TEXT
);
CREATE TABLE CCAM_Praticien (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  acteperso BIT DEFAULT 0,
  activite TEXT,
  code_acte TEXT,
  frequence LONG,
  idps LONG,
  libelle TEXT,
  libelle_long TEXT,
  montant DOUBLE,
  phase TEXT
);
CREATE TABLE CCAM_Saisie (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  codeacte TEXT,
  idliste LONG,
  idps LONG,
  libelle TEXT,
  raccourci TEXT
);
CREATE TABLE CCAM_SaisieLigne (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  acte TEXT,
  activite TEXT,
  association TEXT,
  baseremb DOUBLE,
  baserembhorsforfait DOUBLE,
  coefficient DOUBLE,
  cp TEXT,
  detaildent TEXT,
  diviseur LONG,
  donneeforcee TEXT,
  forcageacteNGAP TEXT,
  idligne LONG,
  idsaisie LONG,
  modamo TEXT,
  montantpaye DOUBLE,
  montantpersonnelpresta DOUBLE,
  phasetraitement TEXT,
  prixunitaire DOUBLE,
  qd TEXT,
  qte LONG,
  regroupement TEXT,
  rembamo DOUBLE,
  remboursementexceptionnel TEXT,
  rmo TEXT,
  supplementcharge TEXT
);
