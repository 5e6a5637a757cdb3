-- rtc database stand-in, what Lync 2010, Lync 2013 and Skype for Business 2015 share: the tables
-- LyncDbConnection and its subclasses name, and the procedures they call.
CREATE TABLE CertificateStore ();
CREATE TABLE ResourceDirectory (ResourceId int, Enabled boolean);
CREATE TABLE ContactGroup (OwnerId int, GroupNumber int, DisplayName bytea);
CREATE TABLE ContactGroupAssoc (OwnerId int, GroupNumber int, BuddyId int);
CREATE TABLE CachedContainerMember (MemberId int);
CREATE TABLE ContainerMemberUser (MemberId int);
CREATE TABLE PromptedSubscriber (SubscriberId int);
CREATE TABLE Delegate (DelegateId int);
CREATE TABLE ConferenceParticipant (EnterpriseId int);
CREATE TABLE UserPolicy (ResourceId int);
CREATE TABLE ResourcePhone (ResourceId int);
CREATE TABLE PstnMeetingId (OrganizerId int, LastUsedDate timestamp, ExternalConfId text, ExternalConfIdCksum int, LastOp text);
CREATE TABLE PUIDDirectory (ResourceId int);
CREATE PROCEDURE RtcpDeleteHomedResourceTransaction(resId int, flag int) LANGUAGE sql AS $$
  DELETE FROM ContactGroupAssoc WHERE OwnerId = resId;
  DELETE FROM ContactGroup WHERE OwnerId = resId;
$$;
CREATE PROCEDURE RtcpDeleteConferenceParticipantByEnterpriseId(resId int) LANGUAGE sql AS $$
  DELETE FROM ConferenceParticipant WHERE EnterpriseId = resId;
$$;
-- Users 1 to 6; dave's (4) disable has not replicated yet. Group names are UTF-8 bytes.
INSERT INTO ResourceDirectory SELECT g, g = 4 FROM generate_series(1, 6) g;
INSERT INTO ContactGroup VALUES (1, 1, convert_to('Friends', 'UTF8')), (1, 2, convert_to('Sales, EMEA', 'UTF8')),
  (1, 3, convert_to('Équipe "A"', 'UTF8')), (2, 1, convert_to('Friends', 'UTF8')), (3, 1, convert_to('Work', 'UTF8')),
  (4, 1, convert_to('Friends', 'UTF8')), (6, 1, convert_to('Friends', 'UTF8'));
INSERT INTO ContactGroupAssoc VALUES (1, 1, 2), (1, 1, 3), (1, 2, 3), (1, 3, 10), (2, 1, 1), (3, 1, 1), (3, 1, 4), (4, 1, 1), (6, 1, 1);
INSERT INTO CachedContainerMember SELECT g FROM generate_series(1, 6) g;
INSERT INTO ContainerMemberUser SELECT g FROM generate_series(1, 6) g;
INSERT INTO PromptedSubscriber SELECT g FROM generate_series(1, 6) g;
INSERT INTO Delegate SELECT g FROM generate_series(1, 6) g;
INSERT INTO ConferenceParticipant SELECT g FROM generate_series(1, 6) g;
INSERT INTO UserPolicy SELECT g FROM generate_series(1, 6) g;
INSERT INTO ResourcePhone SELECT g FROM generate_series(1, 6) g;
INSERT INTO PstnMeetingId SELECT g, '2020-01-01', 'conf' || g, g, 'I' FROM generate_series(1, 6) g;
INSERT INTO PUIDDirectory SELECT g FROM generate_series(1, 6) g;
