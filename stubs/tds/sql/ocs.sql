-- rtc database stand-in, OCS 2007 R2 flavour (Resource + Container + HomedResource): the tables
-- OcsDbConnection names, and the homed-resource procedure it calls.
CREATE TABLE Container ();
CREATE TABLE HomedResource (ResourceId int, Enabled boolean);
CREATE TABLE Delegate (DelegateId int);
CREATE TABLE UserPolicy (ResourceId int);
CREATE TABLE ResourcePhone (ResourceId int);
CREATE TABLE PstnMeetingId (OrganizerId int, LastUsedDate timestamp, ExternalConfId text, ExternalConfIdCksum int);
CREATE TABLE ResourceDirectory (ResourceId int);
CREATE PROCEDURE RtcpDeleteHomedResourceTransaction(resId int, flag int) LANGUAGE sql AS $$
  DELETE FROM HomedResource WHERE ResourceId = resId;
$$;
-- Users 1 to 6; dave's (4) disable has not replicated yet.
INSERT INTO HomedResource SELECT g, g = 4 FROM generate_series(1, 6) g;
INSERT INTO Delegate SELECT g FROM generate_series(1, 6) g;
INSERT INTO UserPolicy SELECT g FROM generate_series(1, 6) g;
INSERT INTO ResourcePhone SELECT g FROM generate_series(1, 6) g;
INSERT INTO PstnMeetingId SELECT g, '2020-01-01', 'conf' || g, g FROM generate_series(1, 6) g;
INSERT INTO ResourceDirectory SELECT g FROM generate_series(1, 6) g;
