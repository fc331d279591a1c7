-- medic.mdb: opened for specialty 50 ([general] basemedic); the code reads no table from it.
PRAGMA user_version = 1;
