-- Stand-in for the installed application's year tables, laid out by the README's start command.
CREATE TABLE IF NOT EXISTS MasterYear2 (seireki TEXT, jpn TEXT);
CREATE TABLE IF NOT EXISTS MasterYear (code INTEGER, Name TEXT, furigana TEXT);
