-- Login data file: the settings read and written before a company data file is opened.

CREATE TABLE IF NOT EXISTS LocalSettings (
    Name TEXT NOT NULL,
    Value TEXT
);
