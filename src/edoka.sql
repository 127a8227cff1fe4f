create table edk_log (rowid integer primary key, mitarbeiternr int, insert_timestamp datetime, xmldata image);
create table edk_data (rowid integer primary key, tgnummer int, insert_timestamp datetime, xmldata image);
