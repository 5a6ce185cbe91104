-- System database (Application.StartupPath & CSISTEMA06): the machine's disk and processor keys.
CREATE TABLE RDO (HD VARCHAR(255), PRO VARCHAR(255));
