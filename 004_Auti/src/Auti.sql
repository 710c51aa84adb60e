CREATE TABLE Auti (ID INTEGER PRIMARY KEY, Partner INTEGER, Naziv TEXT, Marka TEXT, Sasija TEXT, Registracija TEXT, Godina INTEGER, Napomena1 TEXT, Napomena2 TEXT, DatumReg DATETIME);
