-- rtc database stand-in, LCS 2005 flavour (Resource + Endpoint): the tables LcsDbConnection names.
CREATE TABLE Endpoint (OwnerId int);
CREATE TABLE SubscriptionStatic (SubscribedId int);
CREATE TABLE SubscriptionDynamic (SubscribedId int);
CREATE TABLE BatchSubParent (BatchId int, SubscriberId int);
CREATE TABLE BatchSubChild (BatchId int);
CREATE TABLE HomedResourceRegisterTime (ResourceId int);
CREATE TABLE HomedResourcePermission (OwnerId int);
CREATE TABLE ContactGroupAssoc (OwnerId int);
CREATE TABLE ContactGroup (OwnerId int);
CREATE TABLE Contact (OwnerId int);
CREATE TABLE HomedResource (ResourceId int, Enabled boolean);
CREATE TABLE ResourceDirectory (ResourceId int);
-- Users 1 to 6 have a row in each table; only dave (4) is still homed, his disable not replicated.
INSERT INTO Endpoint SELECT g FROM generate_series(1, 6) g;
INSERT INTO SubscriptionStatic SELECT g FROM generate_series(1, 6) g;
INSERT INTO SubscriptionDynamic SELECT g FROM generate_series(1, 6) g;
INSERT INTO BatchSubParent SELECT 100 + g, g FROM generate_series(1, 6) g;
INSERT INTO BatchSubChild SELECT 100 + g FROM generate_series(1, 6) g, generate_series(1, 2);
INSERT INTO HomedResourceRegisterTime SELECT g FROM generate_series(1, 6) g;
INSERT INTO HomedResourcePermission SELECT g FROM generate_series(1, 6) g;
INSERT INTO ContactGroupAssoc SELECT g FROM generate_series(1, 6) g;
INSERT INTO ContactGroup SELECT g FROM generate_series(1, 6) g;
INSERT INTO Contact SELECT g FROM generate_series(1, 6) g;
INSERT INTO HomedResource VALUES (4, true);
INSERT INTO ResourceDirectory SELECT g FROM generate_series(1, 6) g;
