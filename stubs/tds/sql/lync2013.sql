-- rtc database stand-in, Lync 2013 / Skype for Business 2015 flavour (Resource + CertificateStore
-- + ForestDirectory).
CREATE TABLE ForestDirectory ();
CREATE TABLE RtcItem (ItemId int);
INSERT INTO RtcItem SELECT g FROM generate_series(1, 6) g;
