-- The site's database (SQLite): its users, their rebate submissions, and the two tables that
-- Mono's SqliteProfileProvider reads the profile from.
CREATE TABLE Users (UserID INTEGER PRIMARY KEY, LoginName TEXT NOT NULL UNIQUE);
CREATE TABLE Submissions (
    SubmissionID INTEGER PRIMARY KEY, CartID INTEGER, UserID INTEGER REFERENCES Users, SubmissionMethod TEXT,
    FirstName TEXT, LastName TEXT, Address TEXT, City TEXT, StProv TEXT, PostalCode TEXT, Phone TEXT, POBox TEXT,
    VehicleYear TEXT, VehicleMake TEXT, VehicleModel TEXT, TireModel TEXT, TireSize TEXT,
    DocumentSubmitMethodType TEXT, ObsaliaPromotionNumber TEXT, SoccerLeagueName TEXT, SoccerRebateCode TEXT);
CREATE TABLE Profiles (pId TEXT PRIMARY KEY, Username TEXT, ApplicationName TEXT, IsAnonymous INTEGER,
    LastActivityDate DATETIME, LastUpdatedDate DATETIME);
CREATE TABLE ProfileData (pId TEXT PRIMARY KEY, Profile TEXT REFERENCES Profiles, Name TEXT, ValueString TEXT,
    ValueBinary BLOB);
