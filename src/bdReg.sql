-- bdReg.nbs: the trial's record, one row a trial started under a login and a machine.
CREATE TABLE LicenseNote (LoginUserName TEXT, ComputerName TEXT, TrialLimitDate DATETIME);
