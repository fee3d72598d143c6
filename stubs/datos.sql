CREATE TABLE parametro (idparametro TEXT, valor TEXT);
INSERT INTO parametro VALUES ('farmacianombre', 'Farmacia Central'), ('farmaciapoblacion', 'Lugo');
CREATE TABLE varios (idEntorno TEXT, idIdentificador TEXT, cadena TEXT);
INSERT INTO varios VALUES ('ERGAL_CI', 'FECHA_PRECIOMEN', '01/12/2026');
