-- The helpers' database (SQLite), with the tables and columns that modHelpers' SQL names.
-- Make one with: sqlite3 helpers.db < helpers.sql
-- Columns that the code reads but never fills on insert have defaults: lastparsed and
-- dateupdated the current local time, urls.numlinks -1 ("count again").
create table urls (
    urlid integer primary key autoincrement,
    url text,
    numlinks integer default -1,
    lastparsed datetime default (datetime('now', 'localtime')),
    directorypath text
);

create table backlinks (
    urlid integer,
    internallinks integer,
    externallinks integer,
    directorylinks integer,
    lastparsed datetime default (datetime('now', 'localtime'))
);

create table prs (
    urlid integer,
    pr integer,
    dateupdated datetime default (datetime('now', 'localtime'))
);

create table searchengines (
    domain text
);

create table stopwords (
    word text
);
