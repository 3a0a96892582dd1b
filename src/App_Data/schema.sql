-- The tables that BloodBankBLL reads; every row carries its hospital's code.
CREATE TABLE WholeBloodBagStock (
    StockID INTEGER PRIMARY KEY,
    ComponentName TEXT, ComponentCode TEXT, BagNo TEXT, SegmentNo TEXT, LotNo TEXT, Rack TEXT, Volume INTEGER,
    BloodGroup TEXT, BleededDate DATETIME, ExpiryDate DATETIME,
    IsSeparated BOOLEAN NOT NULL DEFAULT 0,
    HoCode TEXT NOT NULL
);
CREATE TABLE SeparatedComponent (
    MasterID INTEGER PRIMARY KEY,
    ProcessCode TEXT, SerialCode TEXT, WholeBloodBagNo TEXT, Component TEXT, ComponentBagNo TEXT,
    BloodVolume NUMERIC, ExpiryDate DATETIME, ProcessedDate DATETIME, Remarks TEXT, ProcessedBy TEXT, Rack TEXT,
    HoCode TEXT NOT NULL
);
