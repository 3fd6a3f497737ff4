-- Update der KPPPT-Datenbank auf Version 6.06
UPDATE _tabVersion SET DBVersion = '6.06';
