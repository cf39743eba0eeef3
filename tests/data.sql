-- The tests' users, each with a mail submission and the profile (stored as Mono's provider stores a
-- string) that points at it. alice's values each hold a character that HTML must encode.
INSERT INTO Users VALUES (1, 'alice'), (2, 'bob'), (3, 'carol');
INSERT INTO Submissions VALUES
  (3, 7, 1, 'Mail', 'FName<', 'LName<', 'Address<', 'City<', 'State<', 'Zipcode<', 'Phone<', 'PoBox<', 'VehicleYear<', 'VehicleMake<', 'VehicleModel<', 'TireModel<', 'TireSize<',
   'SubmissionType<', '55', 'Tigers & Co', 'R<1'),
  (0, 0, 2, 'Mail', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, '55', NULL, NULL),
  (4, 8, 3, 'Mail', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, '12', 'Tigers', NULL);
INSERT INTO Profiles VALUES ('alice', 'alice', '/', 0, 0, 0), ('bob', 'bob', '/', 0, 0, 0), ('carol', 'carol', '/', 0, 0, 0);
INSERT INTO ProfileData VALUES
  ('aliceCartID', 'alice', 'CartID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAE3Cw==', NULL),
  ('aliceSubmissionID', 'alice', 'SubmissionID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAEzCw==', NULL),
  ('bobCartID', 'bob', 'CartID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAItNAs=', NULL),
  ('bobSubmissionID', 'bob', 'SubmissionID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAEwCw==', NULL),
  ('carolCartID', 'carol', 'CartID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAE4Cw==', NULL),
  ('carolSubmissionID', 'carol', 'SubmissionID', 'AAEAAAD/////AQAAAAAAAAAGAQAAAAE0Cw==', NULL);
