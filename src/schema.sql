CREATE TABLE IF NOT EXISTS mediaplayer (
    mediaid INT NOT NULL PRIMARY KEY,
    mediafilename VARCHAR(255) NULL
);
