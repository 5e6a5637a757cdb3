-- rtc database stand-in: what every flavour has. SQL Server compares names case-insensitively, so
-- sysobjects (a view here) and user addresses use a case-insensitive collation.
CREATE COLLATION ci (provider = icu, locale = 'und-u-ks-level2', deterministic = false);
CREATE VIEW sysobjects AS
  SELECT c.oid::int AS id, c.relname::text COLLATE ci AS name FROM pg_class c
    JOIN pg_namespace n ON n.oid = c.relnamespace WHERE n.nspname = 'public'
  UNION ALL
  SELECT p.oid::int, p.proname::text COLLATE ci FROM pg_proc p
    JOIN pg_namespace n ON n.oid = p.pronamespace WHERE n.nspname = 'public';
CREATE TABLE Resource (ResourceId int PRIMARY KEY, UserAtHost text COLLATE ci);
-- The directory stand-in's users (gina is known only to the directory) and one outside contact.
INSERT INTO Resource VALUES (1, 'alice@corp.example'), (2, 'bob@corp.example'), (3, 'carol@corp.example'),
  (4, 'dave@corp.example'), (5, 'erin@corp.example'), (6, 'frank@corp.example'), (10, 'zed@partner.example');
