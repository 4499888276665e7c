-- The rebate site's database; the start applies it where the database is missing.
CREATE TABLE Users (
    UserUID INTEGER PRIMARY KEY,
    UserID TEXT NOT NULL,
    LoginName TEXT NOT NULL UNIQUE,
    LoginStatus TEXT NOT NULL
);

CREATE TABLE Promotions (
    PromotionID INTEGER PRIMARY KEY,
    TermsAndConditions TEXT NOT NULL
);

CREATE TABLE Carts (
    CartID INTEGER PRIMARY KEY,
    PromotionID INTEGER REFERENCES Promotions (PromotionID),
    UserID TEXT,
    UploadDocument1 TEXT,
    UploadDocument2 TEXT,
    UploadDocument3 TEXT,
    SubmitMethodID INTEGER,
    CreateUser TEXT
);
