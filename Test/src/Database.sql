-- The program's tables (DatabaseSchema), in the MariaDB database set in app.config.
CREATE TABLE IF NOT EXISTS Operations (
  N INT NOT NULL,
  SaveDate DATETIME(6) NOT NULL,
  RecordDate DATETIME NULL,
  Operation INT NULL,
  DeviceID INT NULL,
  `Key` VARCHAR(64) NULL,
  Causal INT NULL,
  PRIMARY KEY (SaveDate, N)
);

CREATE TABLE IF NOT EXISTS Alarms (
  DeviceID INT NOT NULL,
  DayTime DATETIME NOT NULL,
  DayMask INT NOT NULL,
  PRIMARY KEY (DeviceID, DayTime)
);

CREATE TABLE IF NOT EXISTS WorkingDays (
  DayVector CHAR(96) NOT NULL,
  PRIMARY KEY (DayVector)
);

CREATE TABLE IF NOT EXISTS DeviceKeys (
  DeviceFamily INT NOT NULL,
  DeviceID INT NOT NULL,
  KeyCode VARCHAR(64) NOT NULL,
  KeyID INT NOT NULL,
  PRIMARY KEY (DeviceFamily, KeyCode, DeviceID)
);
