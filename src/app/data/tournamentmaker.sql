-- Template of a tournament (copied to app/disk/tournaments/<name>.trn, opened as g_miscDB).
CREATE TABLE Seeds(Region INTEGER DEFAULT 0,Seed INTEGER DEFAULT 0,TeamID INTEGER DEFAULT 0,TeamName TEXT DEFAULT '',YearID INTEGER DEFAULT 0);
CREATE TABLE Scores(Region INTEGER DEFAULT 0,GameNumber INTEGER DEFAULT 0,Home INTEGER DEFAULT 0,Away INTEGER DEFAULT 0,HomeScore INTEGER DEFAULT 0,AwayScore INTEGER DEFAULT 0);
