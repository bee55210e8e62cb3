-- The tables behind ExperimenterModel (ExperimenterModel.ssdl). blankDB/bdb is this script run on an empty file.
-- Outcome.TimeframeID and Prediction.OutcomeID carry no foreign key: outcomes are made without a timeframe and
-- predictions are saved before an outcome is chosen, both with 0 there.
CREATE TABLE Event (
    EventID INTEGER PRIMARY KEY AUTOINCREMENT,
    EventName TEXT
);

CREATE TABLE Event_Instances (
    Event_InstanceID INTEGER PRIMARY KEY AUTOINCREMENT,
    InstanceStartDate DATETIME,
    InstanceEndDate DATETIME,
    isOneDay BIT,
    isPerpetual BIT,
    EventID INTEGER NOT NULL REFERENCES Event (EventID) ON DELETE CASCADE,
    EventValue INTEGER
);

CREATE TABLE Timeframe (
    TimeframeID INTEGER PRIMARY KEY AUTOINCREMENT,
    TimeframeName TEXT
);

CREATE TABLE Outcome (
    OutcomeID INTEGER PRIMARY KEY AUTOINCREMENT,
    OutcomeName TEXT,
    Units TEXT,
    TimeframeID INTEGER NOT NULL DEFAULT 0
);

CREATE TABLE Outcome_Data (
    Outcome_DataID INTEGER PRIMARY KEY AUTOINCREMENT,
    OutcomeDate DATETIME,
    OutcomeValue TEXT,
    OutcomeID INTEGER NOT NULL REFERENCES Outcome (OutcomeID) ON DELETE CASCADE
);

CREATE TABLE Prediction (
    PredictionID INTEGER PRIMARY KEY AUTOINCREMENT,
    PredictionName TEXT,
    OutcomeID INTEGER NOT NULL DEFAULT 0
);

CREATE TABLE Prediction_Events (
    PredictionEventID INTEGER PRIMARY KEY AUTOINCREMENT,
    EventID INTEGER NOT NULL REFERENCES Event (EventID),
    PredictionID INTEGER NOT NULL REFERENCES Prediction (PredictionID) ON DELETE CASCADE
);
