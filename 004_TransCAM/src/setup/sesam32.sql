-- sesam32.mdb: patients, practitioners, stored care sheets (FSE) and drafts, lots and their returns,
-- payments, supplementary insurers and the reference tables ([general] basefactu, baseenvoi, basebrouillon).
-- Plain SQL (SQLite). Jet types by name: LONG, SHORT, BYTE, DOUBLE, CURRENCY, DATETIME, BIT (a Yes/No, false until set), TEXT, MEMO;
-- an INTEGER PRIMARY KEY AUTOINCREMENT is a Jet counter.

CREATE TABLE A0T2 (
  cmuc LONG,
  convention LONG,
  coord TEXT,
  declamt LONG,
  ips TEXT,
  nonspecialite LONG,
  qd TEXT,
  specialite LONG
);
CREATE TABLE actes (
  coefficient DOUBLE,
  datefse DATETIME,
  diviseur TEXT,
  ident LONG,
  idpatient LONG,
  idps LONG,
  monnaie TEXT,
  nofse LONG,
  patient TEXT,
  prestation TEXT,
  prixacte DOUBLE,
  quantite TEXT
);
CREATE TABLE ActesCCAM (
  CodeActeCCAM TEXT,
  CodeRegroupement TEXT,
  libelle TEXT,
  PrixUnitaire DOUBLE
);
CREATE TABLE agccam (
  ccam TEXT,
  codeag TEXT
);
CREATE TABLE agfsys (
  cle TEXT,
  code TEXT,
  delirien LONG,
  libelle TEXT,
  mswin LONG
);
CREATE TABLE annuaireCSV (
  caisse TEXT,
  civilite TEXT,
  "code postal" TEXT,
  commune TEXT,
  email TEXT,
  fax TEXT,
  fonction TEXT,
  nom TEXT,
  prenom TEXT,
  service TEXT,
  telephone TEXT
);
CREATE TABLE appareils (
  ident INTEGER PRIMARY KEY AUTOINCREMENT,
  classe TEXT,
  Dateinstallation DATETIME,
  discipline TEXT,
  FTN TEXT,
  FTR TEXT,
  identification LONG,
  libelle TEXT,
  modetraitement TEXT,
  numeroordre LONG,
  Puissance TEXT,
  seuil DOUBLE,
  zoneimplantation TEXT
);
CREATE TABLE ARL (
  ARL_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  ARL_CODE_RECEPTION LONG,
  ARL_CODE_TRAIT TEXT,
  ARL_DATE_CREATION DATETIME,
  ARL_DATE_RECEPT DATETIME,
  ARL_EMETTEUR TEXT,
  ARL_FSE_MAJ BIT DEFAULT 0,
  ARL_LIBELLE_TRAIT TEXT,
  ARL_LOT_MAJ BIT DEFAULT 0,
  ARL_NO_DESTINATAIRE TEXT,
  ARL_NO_LOT LONG,
  ARL_NUMERO LONG,
  ARL_TYPE_CODE_TRAIT TEXT,
  ARL_TYPE_EMETTEUR LONG
);
CREATE TABLE banque (
  nom TEXT
);
CREATE TABLE banquemedecin (
  cle TEXT,
  codebanque TEXT,
  codeguichet TEXT,
  comptecomptable TEXT,
  domiciliation TEXT,
  nom TEXT,
  nombanque TEXT,
  numerodecompte LONG
);
CREATE TABLE brouillon_DES (
  SDES_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  SDES_ABSENCEORDO TEXT,
  SDES_ACCEPTEE BIT DEFAULT 0,
  SDES_accfse TEXT,
  SDES_ACTES_FACTURE TEXT,
  SDES_aldfse TEXT,
  SDES_ANCIEN_NO_LOT LONG,
  SDES_ANNULEE BIT DEFAULT 0,
  SDES_ARL BIT DEFAULT 0,
  SDES_atdatefin TEXT,
  SDES_atnbjours TEXT,
  SDES_ATRAITERMAN BIT DEFAULT 0,
  SDES_AVEC_SCOR BIT DEFAULT 0,
  SDES_carnetm TEXT,
  SDES_CENTREINFO TEXT,
  SDES_CLE_IDENT_PS TEXT,
  SDES_CLE_IDENT_STRUCTURE TEXT,
  SDES_code_praticien LONG,
  SDES_DATE_ARL DATETIME,
  SDES_DATE_DEMANDE DATETIME,
  sdes_date_trans DATETIME,
  SDES_datefseann DATETIME,
  SDES_DATFSE DATETIME,
  SDES_datpres TEXT,
  SDES_EMPLACEMENT_FACTURE TEXT,
  SDES_EN_ATTENTE_PJ BIT DEFAULT 0,
  SDES_ETAT_TLA LONG,
  SDES_FSE_SIGNEE BIT DEFAULT 0,
  SDES_IDENT_PS TEXT,
  SDES_IDENT_STRUCTURE TEXT,
  SDES_idprescripteur TEXT,
  SDES_idprescription TEXT,
  SDES_idremplacant TEXT,
  SDES_lieuexec LONG,
  SDES_NAISSBENEF TEXT,
  SDES_NB_CHARG_TLA LONG,
  SDES_NO_DRE_ASSOCIEE LONG,
  sdes_no_emetteur TEXT,
  sdes_no_fact_tla LONG,
  sdes_no_facture_associee LONG,
  sdes_no_fse_associee LONG,
  SDES_NO_LOT LONG,
  SDES_NO_SERIE_TLA TEXT,
  SDES_NO_SITU LONG,
  SDES_nofseann LONG,
  SDES_NOM_PRAT TEXT,
  sdes_nom_prescript TEXT,
  sdes_nompatient TEXT,
  SDES_nopatient LONG,
  sdes_nosecu TEXT,
  sdes_prenompatient TEXT,
  SDES_RAISON_SOCIALE TEXT,
  SDES_REGROUP_LOT TEXT,
  SDES_RESERVE_PS LONG,
  sdes_tpamo TEXT,
  sdes_tpcomp TEXT,
  SDES_TRAITEMAN BIT DEFAULT 0,
  SDES_TRANS_DEMANDEE BIT DEFAULT 0,
  SDES_TRANS_EN_COURS BIT DEFAULT 0,
  SDES_TRANSMISE BIT DEFAULT 0,
  SDES_TRIBORDEREAU TEXT,
  SDES_TYPE_FACTURE TEXT,
  SDES_TYPE_FLUX TEXT,
  SDES_TYPE_FSE TEXT,
  SDES_TYPE_IDENT_STRUCTURE TEXT
);
CREATE TABLE brouillon_FSE (
  sfse_code INTEGER PRIMARY KEY AUTOINCREMENT,
  SFSE_CODE_STOCK LONG,
  SFSE_SIGNEE BIT DEFAULT 0,
  SFSE_SSVBLOC MEMO
);
CREATE TABLE confrere (
  datemaj DATETIME,
  identconfrere LONG,
  nom TEXT,
  prenom TEXT
);
-- The DMP documents and the MSSanté messages sent that 002's dashboard (TableauDeBord) lists, in the patients'
-- base that the program hands the teleservices.
CREATE TABLE Elements_Dmp (
  etat_document_dmp LONG,
  id_table LONG,
  identifiant_dmp TEXT,
  index_dans_table LONG
);
CREATE TABLE entente (
  codeprestation TEXT,
  coefficient DOUBLE,
  specialite LONG
);
CREATE TABLE ENVOI_LOT (
  ENV_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  ENV_ACCEPTE BIT DEFAULT 0,
  ENV_ARL_EMETTEUR TEXT,
  ENV_ARL_NO_DEST TEXT,
  ENV_ARL_NO_DEST_2 TEXT,
  ENV_ARL_NO_LOT LONG,
  ENV_ARL_NO_LOT_DRE TEXT,
  ENV_ARL_PROV BIT DEFAULT 0,
  ENV_ARL_TYPE_EMET LONG,
  ENV_BAL TEXT,
  ENV_BLOC MEMO,
  ENV_CENTREINFO TEXT,
  ENV_CODE_ARL LONG,
  ENV_DATE_ARL DATETIME,
  ENV_DATE_ARL_PROV DATETIME,
  ENV_DATE_ENVOI DATETIME,
  ENV_DATE_LOT DATETIME,
  ENV_DATE_RECEPT_ARL DATETIME,
  ENV_DATE_T_MANUEL DATETIME,
  ENV_DESTINATAIRE TEXT,
  ENV_DRE_ADRESSE TEXT,
  ENV_DRE_DOMAINE TEXT,
  ENV_DRE_ORG_COMP TEXT,
  ENV_ETAT LONG,
  ENV_FICHIER TEXT,
  ENV_FSE_MAJ BIT DEFAULT 0,
  ENV_IDENT_LOT TEXT,
  ENV_NBRE_FSE LONG,
  ENV_NO_EMETTEUR TEXT,
  ENV_NOM_PRAT TEXT,
  ENV_PREFIXE_SUJET TEXT,
  ENV_REGROUP_FIC TEXT,
  ENV_REMPLACEMENT BIT DEFAULT 0,
  ENV_RSS_DEST TEXT,
  ENV_RSS_SUJET TEXT,
  ENV_SYNTAXE TEXT,
  ENV_TYPE_EMETTEUR TEXT,
  ENV_TYPE_FACTURE LONG,
  ENV_TYPE_FLUX TEXT,
  ENV_VER_CDC TEXT,
  NB_TRANS LONG
);
CREATE TABLE ENVOI_RR (
  ENV_ACCEPTE BIT DEFAULT 0,
  ENV_BLOC MEMO,
  ENV_CODE_ARL TEXT,
  ENV_CODE_ERREUR TEXT,
  ENV_DATE_ARL DATETIME,
  ENV_DATE_ENVOI DATETIME,
  ENV_DATE_RECEPT_ARL DATETIME,
  ENV_ETAT LONG,
  ENV_NO_FSE LONG,
  ENV_NOM_PRAT TEXT,
  ENV_REGION TEXT,
  ENV_RSS_DEST TEXT,
  ENV_RSS_SUJET TEXT,
  ENV_TEXTE_ERREUR TEXT,
  ENV_TYPE_RAPPORT LONG
);
CREATE TABLE erreurs_rsp (
  ersp_ident INTEGER PRIMARY KEY AUTOINCREMENT,
  ERSP_CHEMIN_FICHIER TEXT,
  ERSP_CODEBAL TEXT,
  ersp_corrigee BIT DEFAULT 0,
  ERSP_DATE_CORR DATETIME,
  ERSP_DATE_RSP DATETIME,
  ERSP_DATE_SIGN DATETIME,
  ersp_libelle TEXT,
  ersp_no_fse LONG,
  ERSP_NO_LOT TEXT,
  ERSP_NO_LOT_RSP TEXT,
  ERSP_NO_LOT_TRANS TEXT,
  ERSP_NOM_FICHIER TEXT,
  ERSP_REMARQUES TEXT,
  ERSP_SIGNALEE BIT DEFAULT 0
);
CREATE TABLE executants (
  ident INTEGER PRIMARY KEY AUTOINCREMENT,
  cleidentfac TEXT,
  codeconvention TEXT,
  identfac TEXT,
  modeexercice TEXT,
  nomexecutant TEXT,
  specialite TEXT,
  zonetarif TEXT
);
CREATE TABLE gestionAccident (
  caisse LONG,
  centre LONG,
  fseAT TEXT,
  fseatic TEXT,
  fseatps TEXT,
  refusFSEAVP TEXT,
  regime LONG,
  risqueat TEXT
);
CREATE TABLE HistoriqueMAJ (
  TYPE TEXT,
  Version TEXT
);
CREATE TABLE Historique_MsSante (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  date_envoi DATETIME,
  destinataire TEXT,
  etat LONG,
  id_table LONG,
  index_dans_table LONG,
  insQualifie BIT DEFAULT 0,
  objet TEXT
);
CREATE TABLE jourferies (
  ident INTEGER PRIMARY KEY AUTOINCREMENT,
  dateferie DATETIME
);
CREATE TABLE libellevitale (
  couvertequiv TEXT,
  ident LONG,
  libelle TEXT
);
CREATE TABLE medtraitant (
  convention TEXT,
  identconfrere LONG,
  identgene LONG
);
CREATE TABLE modereglement (
  ident LONG,
  libelle TEXT
);
CREATE TABLE mutcorresp (
  libelle TEXT,
  mutnum TEXT,
  noamc TEXT,
  regcaicen TEXT
);
CREATE TABLE mutregroup (
  AMC TEXT,
  critsec TEXT,
  libelleOC TEXT,
  libelleOS TEXT,
  Libelletyp TEXT,
  orgsignataire TEXT,
  typconv TEXT
);
CREATE TABLE mutuelles4 (
  numero INTEGER PRIMARY KEY AUTOINCREMENT,
  activationsts TEXT,
  aiguillageSTS TEXT,
  attestationpapier LONG,
  convent TEXT,
  conventiongroupee TEXT,
  criteresecondaire TEXT,
  domaine TEXT,
  dreannul TEXT,
  dremodif TEXT,
  franchise DOUBLE,
  hote TEXT,
  identsignataire TEXT,
  libelleorganisme TEXT,
  libellesignataire TEXT,
  limforfait DOUBLE,
  limite1 LONG,
  malpres LONG,
  mutnumcorresp TEXT,
  nrres DOUBLE,
  Numcontrat TEXT,
  oper TEXT,
  presta TEXT,
  Routage TEXT,
  seuil DOUBLE,
  specialite LONG,
  stmalpres LONG,
  stnrpres LONG,
  stratlimit DOUBLE,
  tauxlimit DOUBLE,
  typeaccord TEXT,
  typecontrat LONG,
  typeconvention TEXT,
  typepresta TEXT
);
CREATE TABLE numlot (
  derniernolot LONG,
  derniernolotDRE TEXT,
  identps TEXT
);
CREATE TABLE oppositionvitale (
  noserie TEXT
);
CREATE TABLE orgadest (
  adresse1 TEXT,
  adresse2 TEXT,
  caisse LONG,
  cedex TEXT,
  centre TEXT,
  centreinfo TEXT,
  codpost TEXT,
  destinataire TEXT,
  fax TEXT,
  libelle TEXT,
  libelleregime TEXT,
  regime LONG,
  telephone TEXT,
  ville TEXT
);
CREATE TABLE paiements (
  banquePayeur TEXT,
  datefds DATETIME,
  datepaiement DATETIME,
  Datevisite DATETIME,
  Devise TEXT,
  hp TEXT,
  identpaiement LONG,
  identpatient LONG,
  identps LONG,
  modereglement TEXT,
  montantdu DOUBLE,
  montantpaye DOUBLE,
  Montanttotal DOUBLE,
  nofse LONG,
  novisite TEXT,
  patient TEXT,
  payeur TEXT,
  remisenbanque TEXT,
  typetierspayant TEXT
);
CREATE TABLE parametres (
  nom TEXT,
  valeur TEXT
);
CREATE TABLE patient (
  adresse TEXT,
  adresseassu TEXT,
  aiguillageSTS TEXT,
  caissegest LONG,
  centregest LONG,
  clesecuassu TEXT,
  codald TEXT,
  code_INSEE TEXT,
  codegestion TEXT,
  Convention TEXT,
  conventionreferent TEXT,
  cp TEXT,
  cpassu TEXT,
  datecre DATETIME,
  datedebutcomp DATETIME,
  datefincentpcent DATETIME,
  datefindroits DATETIME,
  datefinmutuelle DATETIME,
  datelunaire TEXT,
  datemaj TEXT,
  dnaiss DATETIME,
  domaineAMC TEXT,
  droitsmutuelle TEXT,
  fcadresse LONG,
  fccp LONG,
  fcdnaiss LONG,
  fclnaiss LONG,
  fcnom LONG,
  fcprenom LONG,
  fcsecu LONG,
  fctel LONG,
  fctelp LONG,
  fcville LONG,
  garantiesmutuelle TEXT,
  hotegestionnaireAMC TEXT,
  identifiant LONG,
  identmutuelle TEXT,
  libellecartevitale LONG,
  lienassu LONG,
  noadhermut TEXT,
  noamc TEXT,
  noassureAMC TEXT,
  nom TEXT,
  nomassu TEXT,
  nomjf TEXT,
  notesituassu TEXT,
  numdossier LONG,
  prenom TEXT,
  prenomassu TEXT,
  qualite LONG,
  ranggem TEXT,
  regime TEXT,
  routagefluxAMC TEXT,
  secu TEXT,
  secuassu TEXT,
  serievitale TEXT,
  sEXE TEXT,
  situassu LONG,
  situationfactu TEXT,
  tla_accidentdc TEXT,
  tla_dateaccdc DATETIME,
  tla_dateacctrav DATETIME,
  tla_datelecture DATETIME,
  tla_datemater DATETIME,
  tla_noacctrav TEXT,
  tla_recup BIT DEFAULT 0,
  tla_typecontexte TEXT,
  tla_zoneamc TEXT,
  traitementAMC TEXT,
  typeimmat TEXT,
  ville TEXT,
  villeassu TEXT
);
CREATE TABLE periodecodecouv (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  codeald TEXT,
  codesitu TEXT,
  datedebut DATETIME,
  datefin DATETIME,
  idpatient LONG
);
CREATE TABLE praticien (
  IdPS INTEGER PRIMARY KEY AUTOINCREMENT,
  agoptccam LONG,
  agrement1 TEXT,
  agrement2 TEXT,
  agrement3 TEXT,
  caisseexecutant LONG,
  cheag TEXT,
  chefini TEXT,
  cheflien TEXT,
  chelien TEXT,
  chenoemie TEXT,
  cherecettes TEXT,
  cleidentfac TEXT,
  cleidentnat TEXT,
  cleidentremplace TEXT,
  cleidentstruc TEXT,
  codconventionnel TEXT,
  codecivilite TEXT,
  cpterecettese LONG,
  cptetiersamo LONG,
  cptetiersmut LONG,
  dateinstallsm DATETIME,
  datepreminstall DATETIME,
  defautcodeactivite LONG,
  defautcodephase LONG,
  depcmu BIT DEFAULT 0,
  detailcadrerechccam LONG,
  detailMinLettresRechCCAM TEXT,
  detailoptionRechCCAM LONG,
  gestionCCAM TEXT,
  gestionexecutant TEXT,
  gestionNGAP TEXT,
  habfse TEXT,
  hablot TEXT,
  modeexercice TEXT,
  noidentfac TEXT,
  noidentnat TEXT,
  noidentremplace TEXT,
  noidentstruc TEXT,
  nomps TEXT,
  numerosituation LONG,
  optioncoordination TEXT,
  Password TEXT,
  prefixe TEXT,
  prenomps TEXT,
  raisonsocstruc TEXT,
  referent BIT DEFAULT 0,
  secteuractivite TEXT,
  specialite TEXT,
  statutexercice TEXT,
  stsaffichageinformation TEXT,
  stsassistanceauto LONG,
  traiterretours LONG DEFAULT 0,
  typcarteps TEXT,
  typidentfacps LONG,
  typidentnat TEXT,
  typidentstruc TEXT,
  utilisationSTS TEXT,
  zoneik TEXT,
  zonetarifaire TEXT
);
CREATE TABLE prescripteur (
  identpresc INTEGER PRIMARY KEY AUTOINCREMENT,
  nompresc TEXT
);
CREATE TABLE prestaass (
  associe TEXT,
  presta TEXT,
  specia LONG
);
CREATE TABLE prestadiv (
  actnatasat TEXT,
  actnatasm TEXT,
  actnatass TEXT,
  actnatassmg BIT DEFAULT 0,
  codeprestation TEXT,
  coefficient TEXT,
  coefmax DOUBLE,
  coefmin DOUBLE,
  inddepl TEXT,
  majnuit TEXT,
  prescription TEXT,
  SDSMG BIT DEFAULT 0,
  TRtheorAMPI LONG,
  TRtheorAMPIN3 LONG,
  trtheorCRPCEN DOUBLE,
  trtheorRGA DOUBLE
);
CREATE TABLE prestaqual (
  actegratuit BIT DEFAULT 0,
  agemaxa DOUBLE,
  agemaxm DOUBLE,
  agemina DOUBLE,
  ageminm DOUBLE,
  assure BIT DEFAULT 0,
  autreayantdroit BIT DEFAULT 0,
  codeprestation TEXT,
  collateral BIT DEFAULT 0,
  concubin BIT DEFAULT 0,
  Conjoint BIT DEFAULT 0,
  conjointdivorce BIT DEFAULT 0,
  conjointsepare BIT DEFAULT 0,
  conjointveuf BIT DEFAULT 0,
  da BIT DEFAULT 0,
  daed BIT DEFAULT 0,
  deplanp BIT DEFAULT 0,
  dm BIT DEFAULT 0,
  dmde BIT DEFAULT 0,
  enfant BIT DEFAULT 0,
  entente BIT DEFAULT 0,
  exigence BIT DEFAULT 0,
  nonremb BIT DEFAULT 0,
  T2Bis_NC_BS_Autres DOUBLE,
  T2Bis_NC_BS_CMU_ACS DOUBLE,
  T2Bis_S1_Contrat_Aucun DOUBLE,
  T2Bis_S1_Contrat_Optam DOUBLE,
  T2Bis_S2_Contrat_Aucun_BS_Autres DOUBLE,
  T2Bis_S2_Contrat_Aucun_BS_CMU_ACS DOUBLE,
  T2Bis_S2_Contrat_Optam DOUBLE
);
CREATE TABLE PrestaSpecialites (
  prestation TEXT,
  specialites TEXT
);
CREATE TABLE prestations (
  codageaffine BIT DEFAULT 0,
  code TEXT,
  forcage TEXT,
  groupefonctdetail TEXT,
  groupefonctgeneral TEXT,
  libelle TEXT,
  nonsoumisemtm BIT DEFAULT 0,
  Type TEXT,
  typenomenclature TEXT
);
CREATE TABLE PRIXdep (
  convention LONG,
  debutvalid DATETIME,
  finvalid DATETIME,
  indemid DOUBLE,
  indemif DOUBLE,
  indemifa DOUBLE,
  prixik DOUBLE,
  prixikm DOUBLE,
  prixiks DOUBLE,
  specia LONG,
  zonetarif LONG
);
CREATE TABLE prixprest (
  convention LONG,
  debutvalid DATETIME,
  finvalid DATETIME,
  Majordjf DOUBLE,
  Majornuit DOUBLE,
  numero LONG,
  prestation TEXT,
  prixauto DOUBLE,
  prixconv DOUBLE,
  specia LONG,
  zonetarif LONG
);
CREATE TABLE prixprestE (
  convention LONG,
  debutvalid DATETIME,
  finvalid DATETIME,
  majordjf DOUBLE,
  majornuit DOUBLE,
  numero LONG,
  prestation TEXT,
  prixauto DOUBLE,
  prixconv DOUBLE,
  specia LONG,
  zonetarif TEXT
);
CREATE TABLE RECEPTION_ARL (
  REC_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  REC_CHEMIN_FICHIER TEXT,
  REC_CODEBAL TEXT,
  REC_DATE_RECEPT DATETIME,
  REC_MESSAGE MEMO,
  REC_NOM_FICHIER TEXT
);
-- The regimes and the centres de service: the reference imports copy the regimes (codes and labels below)
-- and empty the centres.
CREATE TABLE regimes (
  code TEXT,
  libelle TEXT
);
INSERT INTO regimes (code, libelle) VALUES ('01', 'Régime général'), ('02', 'Régime agricole'),
  ('03', 'Travailleurs indépendants'), ('04', 'SNCF'), ('05', 'RATP'), ('06', 'Marins (ENIM)'),
  ('07', 'Mines'), ('08', 'Militaires'), ('10', 'Clercs et employés de notaires'), ('17', 'Cultes');
CREATE TABLE centreservice (
  regime TEXT,
  caisse TEXT,
  centre TEXT,
  libelle TEXT
);
CREATE TABLE remplacant (
  ident INTEGER PRIMARY KEY AUTOINCREMENT,
  datesremplacement TEXT,
  identremplacant TEXT,
  identremplace TEXT,
  idps LONG,
  situationremplacant LONG,
  situationremplace LONG
);
CREATE TABLE retourpaiements (
  ident INTEGER PRIMARY KEY AUTOINCREMENT,
  AMCDEST TEXT,
  archivage TEXT,
  basecomp LONG,
  bendnaiss DATETIME,
  bennom TEXT,
  benprenom TEXT,
  benrnaiss TEXT,
  benunitegest TEXT,
  caisseemetteur TEXT,
  centreemetteur TEXT,
  cleimmatass TEXT,
  cleNIRindiv TEXT,
  complementfacture TEXT,
  datecomptable DATETIME,
  datecreation DATETIME,
  datecreationlot DATETIME,
  datedessoins TEXT,
  datefacturation DATETIME,
  Datefinsoins DATETIME,
  Dateprescription TEXT,
  depense DOUBLE,
  dernieredate TEXT,
  destinataire TEXT,
  detcodif TEXT,
  detdeb TEXT,
  detfin TEXT,
  detlibelle TEXT,
  detperiode TEXT,
  devise TEXT,
  facture TEXT,
  fsecreation LONG,
  IDENTAMC TEXT,
  identRSP LONG,
  immatass TEXT,
  libellevir1 TEXT,
  libellevir2 TEXT,
  lieuexecution TEXT,
  lot TEXT,
  montantact DOUBLE DEFAULT 0,
  montantsup DOUBLE DEFAULT 0,
  mtalsace DOUBLE DEFAULT 0,
  mtamcdemande TEXT,
  mtamodemande DOUBLE,
  mtcomp DOUBLE DEFAULT 0,
  Natureass TEXT,
  NIRindiv TEXT,
  nomass TEXT,
  nompatient TEXT,
  nomusageass TEXT,
  numeroemetteur LONG,
  payeur TEXT,
  prenomass TEXT,
  prenompatient TEXT,
  regimeemetteur TEXT,
  remarques TEXT,
  retourtraite TEXT,
  tcalsace DOUBLE,
  tpcomp LONG,
  traitementAMC TEXT,
  typefacturePS TEXT,
  typeretour TEXT
);
CREATE TABLE saisie_actes (
  acte TEXT,
  acte_equiv TEXT,
  acte_saisi TEXT,
  ancien_prix_acte DOUBLE,
  ANCIEN_PRIX_DATE_FIN DATETIME,
  coef_autorise BIT DEFAULT 0,
  COMPLEMENT_PREST TEXT,
  pasliste BIT DEFAULT 0,
  prix_acte DOUBLE,
  QUALIF_DEPENSE TEXT,
  specialite TEXT
);
CREATE TABLE saisie_actesE (
  acte TEXT,
  acte_equiv TEXT,
  acte_saisi TEXT,
  ancien_prix_acte DOUBLE,
  ANCIEN_PRIX_DATE_FIN DATETIME,
  coef_autorise BIT DEFAULT 0,
  COMPLEMENT_PREST TEXT,
  pasliste BIT DEFAULT 0,
  prix_acte DOUBLE,
  QUALIF_DEPENSE TEXT,
  specialite TEXT
);
CREATE TABLE specialites (
  adsagemax LONG,
  adsagemin LONG,
  code LONG,
  excluparc BIT DEFAULT 0,
  hadsagemax LONG,
  hadsagemin LONG,
  libelle TEXT,
  ouvratp BIT DEFAULT 0
);
-- The INS statuses of the patients that the teleservices keep (002's Teleservice_interface_acces_dmp), one row
-- a check, in the patients' base.
CREATE TABLE StatutIns (
  DateVerif DATETIME,
  ErreurINS TEXT,
  idPatient LONG,
  InsC TEXT,
  LieuNaissance TEXT,
  NirIndividu TEXT,
  Nom TEXT,
  OID TEXT,
  Prenoms TEXT,
  Sexe TEXT,
  StatutIns LONG,
  TypeValidation TEXT
);
CREATE TABLE stockage_DES (
  SDES_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  SDES_ABSENCEORDO TEXT,
  SDES_ACCEPTEE BIT DEFAULT 0,
  SDES_accfse TEXT,
  SDES_ACTES_FACTURE TEXT,
  SDES_aldfse TEXT,
  SDES_ANCIEN_NO_LOT LONG,
  SDES_ANNULEE BIT DEFAULT 0,
  SDES_ARL BIT DEFAULT 0,
  SDES_atdatefin TEXT,
  SDES_atnbjours TEXT,
  SDES_ATRAITERMAN BIT DEFAULT 0,
  SDES_AVEC_SCOR BIT DEFAULT 0,
  SDES_carnetm TEXT,
  SDES_CENTREINFO TEXT,
  SDES_CLE_IDENT_PS TEXT,
  SDES_CLE_IDENT_STRUCTURE TEXT,
  SDES_code_praticien LONG,
  SDES_DATE_ARL DATETIME,
  SDES_DATE_DEMANDE DATETIME,
  sdes_date_trans DATETIME,
  SDES_datefseann DATETIME,
  SDES_DATFSE DATETIME,
  SDES_datpres TEXT,
  SDES_EMPLACEMENT_FACTURE TEXT,
  SDES_EN_ATTENTE_PJ BIT DEFAULT 0,
  SDES_ETAT_TLA LONG,
  SDES_FSE_SIGNEE BIT DEFAULT 0,
  SDES_IDENT_PS TEXT,
  SDES_IDENT_STRUCTURE TEXT,
  SDES_idprescripteur TEXT,
  SDES_idprescription TEXT,
  SDES_idremplacant TEXT,
  SDES_lieuexec LONG,
  SDES_NAISSBENEF TEXT,
  SDES_NB_CHARG_TLA LONG,
  SDES_NO_DRE_ASSOCIEE LONG,
  sdes_no_emetteur TEXT,
  sdes_no_fact_tla LONG,
  sdes_no_facture_associee LONG,
  sdes_no_fse_associee LONG,
  SDES_NO_LOT LONG,
  SDES_NO_SERIE_TLA TEXT,
  SDES_NO_SITU LONG,
  SDES_nofseann LONG,
  SDES_NOM_PRAT TEXT,
  sdes_nom_prescript TEXT,
  sdes_nompatient TEXT,
  SDES_nopatient LONG,
  sdes_nosecu TEXT,
  sdes_prenompatient TEXT,
  SDES_RAISON_SOCIALE TEXT,
  SDES_REGROUP_LOT TEXT,
  SDES_RESERVE_PS LONG,
  sdes_tpamo TEXT,
  sdes_tpcomp TEXT,
  SDES_TRAITEMAN BIT DEFAULT 0,
  SDES_TRANS_DEMANDEE BIT DEFAULT 0,
  SDES_TRANS_EN_COURS BIT DEFAULT 0,
  SDES_TRANSMISE BIT DEFAULT 0,
  SDES_TRIBORDEREAU TEXT,
  SDES_TYPE_FACTURE TEXT,
  SDES_TYPE_FLUX TEXT,
  SDES_TYPE_FSE TEXT,
  SDES_TYPE_IDENT_STRUCTURE TEXT
);
CREATE TABLE stockage_FSE (
  sfse_code INTEGER PRIMARY KEY AUTOINCREMENT,
  SFSE_CODE_STOCK LONG,
  SFSE_SIGNEE BIT DEFAULT 0,
  SFSE_SSVBLOC MEMO
);
CREATE TABLE stockage_scor (
  ENV_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  ENV_ACCEPTE BIT DEFAULT 0,
  ENV_ARL_NO_LOT LONG,
  ENV_DATE_ARL DATETIME,
  ENV_DESTINATAIRE TEXT,
  ENV_ETAT LONG,
  ENV_FICHIER TEXT,
  ENV_NO_EMETTEUR TEXT,
  ENV_RSS_DEST TEXT,
  ENV_RSS_SUJET TEXT,
  NB_TRANS LONG,
  SSCOR_ARL BIT DEFAULT 0,
  SSCOR_DATE DATETIME,
  SSCOR_ENV_CODE_ARL LONG,
  SSCOR_NO_LOT LONG,
  SSCOR_NOM_ENTETE TEXT,
  SSCOR_REFERENCES_PJ TEXT
);
CREATE TABLE stockage_STS (
  SSTS_CODE INTEGER PRIMARY KEY AUTOINCREMENT,
  SSTS_CODE_STOCK LONG,
  SSTS_SSVBLOC MEMO,
  SSTS_TYPE TEXT
);
CREATE TABLE T05BIS (
  ccam TEXT,
  complement TEXT,
  modccam TEXT,
  prestation TEXT
);
CREATE TABLE T14 (
  caisse TEXT,
  justifexo TEXT,
  natureassu TEXT,
  parcours TEXT,
  Prestation TEXT,
  regime TEXT,
  tauxhorsparcours DOUBLE,
  topMT TEXT
);
CREATE TABLE t152 (
  agemaxa DOUBLE,
  agemina DOUBLE,
  caisse LONG,
  centre LONG,
  mutuelle TEXT,
  NIR TEXT,
  regime LONG
);
CREATE TABLE T153 (
  acteccam TEXT,
  justifexo TEXT,
  natureassu TEXT,
  prestation TEXT
);
CREATE TABLE T17BIS (
  acte TEXT,
  convention LONG,
  coord BIT DEFAULT 0,
  encmu BIT DEFAULT 0,
  horscmu BIT DEFAULT 0,
  parcours TEXT
);
CREATE TABLE T18 (
  contexte LONG,
  durval DOUBLE,
  specialite LONG
);
CREATE TABLE T20X (
  notable LONG,
  specia LONG
);
CREATE TABLE T21X (
  notable LONG,
  presta TEXT
);
CREATE TABLE tauremb1 (
  accident TEXT,
  ald TEXT,
  codecouverture TEXT,
  debutvalid DATETIME,
  finvalid DATETIME,
  justifexo TEXT,
  numero LONG,
  prest TEXT,
  regimepat LONG,
  tauxremb DOUBLE,
  typeps TEXT
);
CREATE TABLE tierspayant (
  ident LONG,
  libelle TEXT
);
CREATE TABLE TLA (
  codeTLA INTEGER PRIMARY KEY AUTOINCREMENT,
  enteteNumeroFse LONG,
  identTLA TEXT,
  nbreIdentFact TEXT,
  numeroSerie TEXT,
  supprime BIT DEFAULT 0,
  typeFonct TEXT,
  versionLogiciel TEXT
);
CREATE TABLE typedest (
  regime LONG,
  typedestinataire TEXT
);

-- The reference rows that a fresh base needs: the payment modes the care sheet offers (Fonction > Mode de
-- règlement picks Espèces, Chèque and CB by their place: 0, 1 and 3), the social security ceiling that the
-- options show (PMSS, in cents, the code's default), the specialty of the shipped CPS card (01).
INSERT INTO modereglement (ident, libelle) VALUES (0, 'Espèces'), (1, 'Chèque'), (2, 'Virement'), (3, 'Carte bancaire');
INSERT INTO parametres (nom, valeur) VALUES ('PMSS', '294600');
INSERT INTO specialites (code, libelle) VALUES (1, 'Médecine générale');

-- The receiving body of the test card's insurer (regime 01, fund 751, stubs/native/cartes/vitale.txt)
-- and its recipient type, which the lot file's header names.
INSERT INTO orgadest (caisse, centre, centreinfo, destinataire, libelle, regime) VALUES (751, '0001', '751', '751', 'CPAM de test', 1);
INSERT INTO typedest (regime, typedestinataire) VALUES (1, 'CP');

-- The reimbursement rate of the test card's coverage (regime 01, practitioner type R of specialty 01, coverage
-- code 00100: no ALD and the situation 0100 of stubs/native/cartes/vitale.txt): 70 %, the AMO part of an act,
-- which the care sheet's third-party payment (Tiers payant AMO) asks the insurer for.
INSERT INTO tauremb1 (codecouverture, debutvalid, finvalid, justifexo, numero, regimepat, tauxremb, typeps)
  VALUES ('00100', '2000-01-01 00:00:00', '2099-12-31 00:00:00', '0', 1, 1, 70, 'R');

-- What the reference imports copy (makedb.sh makes the reference base from this file too): the general
-- regime's rule for work-accident care sheets, for every fund and centre (Régimes couverts AT >
-- Importation base de référence), and a complementary insurer's grouping (Regroupements mutuelles).
INSERT INTO gestionAccident (regime, caisse, centre, risqueat, fseAT, fseatps, refusFSEAVP, fseatic) VALUES (1, 0, 0, '1', '1', '1', '0', '1');
INSERT INTO mutregroup (AMC, typconv, orgsignataire, libelleOC, libelleOS, Libelletyp) VALUES ('88888888', 'TP', '88888888', 'Mutuelle', 'Mutuelle', 'Tiers payant');
