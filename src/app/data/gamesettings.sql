-- Program settings (app/data/gamesettings.db). mainmenu.vb and gamescreen.PopupsAndSounds.vb read the columns by position, so the order stays.
CREATE TABLE Settings(ID INTEGER PRIMARY KEY,LastSave TEXT NOT NULL DEFAULT '',AutoSub BOOLEAN NOT NULL DEFAULT 0,PauseAtStops BOOLEAN NOT NULL DEFAULT 1,
 ShowHalf BOOLEAN NOT NULL DEFAULT 1,Speed INTEGER NOT NULL DEFAULT 5,GameSounds BOOLEAN NOT NULL DEFAULT 1,DashboardByName BOOLEAN NOT NULL DEFAULT 0);
INSERT INTO Settings VALUES(1,'',0,1,1,5,1,0);
