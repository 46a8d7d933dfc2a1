CREATE TABLE Users (UserID TEXT PRIMARY KEY, LoginName TEXT UNIQUE NOT NULL);
CREATE TABLE Submissions (
  SubmissionID INTEGER PRIMARY KEY, CartID INTEGER NOT NULL, UserID TEXT NOT NULL REFERENCES Users(UserID),
  DocumentSubmitMethodType TEXT, Email TEXT, FirstName TEXT, LastName TEXT, Address TEXT, City TEXT, StProv TEXT, PostalCode TEXT, Phone TEXT,
  VehicleYear INTEGER, VehicleMake TEXT, VehicleModel TEXT, TireModel TEXT, TireSize TEXT,
  ObsaliaPromotionNumber TEXT, SoccerLeagueName TEXT, SoccerRebateCode TEXT);
CREATE TABLE AdImpressions (AdID INTEGER, UserName TEXT, Url TEXT, ImageName TEXT, Views INTEGER, Clicks INTEGER, CreateDate TEXT);
CREATE TABLE Profiles (pId TEXT PRIMARY KEY, Username TEXT, ApplicationName TEXT, IsAnonymous INTEGER, LastActivityDate TEXT, LastUpdatedDate TEXT);
CREATE TABLE ProfileData (pId TEXT PRIMARY KEY, Profile TEXT REFERENCES Profiles(pId), Name TEXT, ValueString TEXT, ValueBinary BLOB);
