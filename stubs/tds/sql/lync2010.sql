-- rtc database stand-in, Lync 2010 flavour (Resource + CertificateStore, no ForestDirectory).
CREATE TABLE Item (ItemId int);
INSERT INTO Item SELECT g FROM generate_series(1, 6) g;
