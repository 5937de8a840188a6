-- Schema and seed of the site's database. start.sh and test.sh make App_Data/site.db from it.
-- PromotionType 1 is Tire and CommClass 1 is MiddleTire; Users.Status 1 is Active, 0 inactive.
CREATE TABLE Promotions (PromotionID INTEGER PRIMARY KEY, Name TEXT NOT NULL, PromotionType INTEGER NOT NULL, CommClass INTEGER NOT NULL);
CREATE TABLE Users (UserID INTEGER PRIMARY KEY, LoginName TEXT NOT NULL UNIQUE, Status INTEGER NOT NULL, UniqueIdentifierID INTEGER);
CREATE TABLE SurveyQuestions (QuestionID INTEGER PRIMARY KEY, PromotionID INTEGER NOT NULL, Number INTEGER NOT NULL, Text TEXT NOT NULL);
CREATE TABLE SurveyAnswers (AnswerID INTEGER PRIMARY KEY, QuestionID INTEGER NOT NULL, Value TEXT NOT NULL, Text TEXT NOT NULL);
CREATE TABLE VehicleMakes (MakeID INTEGER PRIMARY KEY, Name TEXT NOT NULL);
CREATE TABLE VehicleModels (ModelID INTEGER PRIMARY KEY, MakeID INTEGER NOT NULL, YearID INTEGER NOT NULL, PromotionID INTEGER NOT NULL, Name TEXT NOT NULL);
CREATE TABLE Carts (CartID INTEGER PRIMARY KEY, UserID INTEGER NOT NULL, PromotionID INTEGER NOT NULL);
-- The tables of Mono's SqliteProfileProvider. A signed-in user's profile has IsAnonymous 0; an
-- Int32 value is the base64 of its BinaryFormatter form (the one below is 1).
CREATE TABLE Profiles (pId CHAR(36) NOT NULL PRIMARY KEY, Username VARCHAR(255) NOT NULL, ApplicationName VARCHAR(255) NOT NULL, IsAnonymous BOOLEAN, LastActivityDate DATETIME, LastUpdatedDate DATETIME);
CREATE TABLE ProfileData (pId CHAR(36) NOT NULL PRIMARY KEY, Profile CHAR(36) NOT NULL, Name VARCHAR(255) NOT NULL, ValueString TEXT, ValueBinary BLOB);

INSERT INTO Promotions VALUES (1, 'Spring Tire Rebate', 1, 1), (2, 'Oil Change Rebate', 2, 2);
-- alice: active, PromotionID 1 and CartID 1; bob: active, no PromotionID; carol: inactive.
INSERT INTO Users VALUES (1, 'alice', 1, 1001), (2, 'bob', 1, 1002), (3, 'carol', 0, 1003);
INSERT INTO Profiles VALUES ('p-alice', 'alice', '/', 0, '2026-01-01', '2026-01-01'), ('p-bob', 'bob', '/', 0, '2026-01-01', '2026-01-01'), ('p-carol', 'carol', '/', 0, '2026-01-01', '2026-01-01');
INSERT INTO ProfileData VALUES
 ('d-1', 'p-alice', 'PromotionID', 'AAEAAAD/////AQAAAAAAAAAEAQAAAAxTeXN0ZW0uSW50MzIBAAAAB21fdmFsdWUACAEAAAAL', NULL),
 ('d-2', 'p-alice', 'CartID', 'AAEAAAD/////AQAAAAAAAAAEAQAAAAxTeXN0ZW0uSW50MzIBAAAAB21fdmFsdWUACAEAAAAL', NULL),
 ('d-3', 'p-carol', 'PromotionID', 'AAEAAAD/////AQAAAAAAAAAEAQAAAAxTeXN0ZW0uSW50MzIBAAAAB21fdmFsdWUACAEAAAAL', NULL);
INSERT INTO SurveyQuestions VALUES
 (1, 1, 6, 'How many vehicles do you own?'), (2, 1, 7, 'What is your age?'),
 (3, 1, 8, 'How many years have you driven?'), (4, 1, 9, 'How many tires did you buy?'),
 (5, 1, 10, 'What tire brand did you buy?'), (6, 1, 11, 'How did you hear of us?'),
 (7, 2, 6, 'Which oil did you use?');
INSERT INTO SurveyAnswers VALUES
 (1, 1, '1', 'One'), (2, 1, '2', 'Two or more'),
 (3, 2, '18', 'Under 30'), (4, 2, '30', '30 to 50'), (5, 2, '50', 'Over 50'),
 (6, 3, '1', 'Under 5'), (7, 3, '5', '5 or more'),
 (8, 4, '2', 'Two'), (9, 4, '4', 'Four'),
 (10, 5, 'A', 'Roadstar'), (11, 5, 'B', 'Trailmax'),
 (12, 6, 'web', 'The web'), (13, 6, 'radio', 'Radio'), (14, 6, 'friend', 'A friend'),
 (15, 7, 'syn', 'Synthetic'), (16, 7, 'min', 'Mineral');
INSERT INTO VehicleMakes VALUES (1, 'Ford'), (2, 'Honda');
INSERT INTO VehicleModels VALUES (1, 1, 2020, 1, 'Focus'), (2, 1, 2020, 2, 'Fiesta'), (3, 2, 2021, 1, 'Civic');
INSERT INTO Carts VALUES (1, 1, 1);
