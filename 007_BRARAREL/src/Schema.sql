-- The program's database: made by the OleDb replacement (stubs/OleDb) when the file is new.
-- Tables and columns as _BRARARELDataSet and the program's SQL use them.
CREATE TABLE vehicles (number VARCHAR(255) NOT NULL PRIMARY KEY, speed_limit VARCHAR(255));
CREATE TABLE drivers (number VARCHAR(255) NOT NULL PRIMARY KEY, name VARCHAR(255));
CREATE TABLE trips (id INTEGER PRIMARY KEY AUTOINCREMENT, driver_number VARCHAR(255), vehicle_number VARCHAR(255), begin_at DATETIME, end_at DATETIME, distance REAL, data_date DATETIME);
CREATE TABLE events (id INTEGER PRIMARY KEY AUTOINCREMENT, trip_id INTEGER, type VARCHAR(255), reference REAL, `value` REAL, event_datetime DATETIME);
-- Date/Time columns hold a date whatever text is written to them, so every date is kept as
-- yyyy-MM-dd HH:mm:ss and compares equal to date literals and parameters.
CREATE TRIGGER trips_dates AFTER INSERT ON trips BEGIN
    UPDATE trips SET begin_at = datetime(begin_at), end_at = datetime(end_at), data_date = datetime(data_date) WHERE id = NEW.id;
END;
CREATE TRIGGER events_dates AFTER INSERT ON events BEGIN
    UPDATE events SET event_datetime = datetime(event_datetime) WHERE id = NEW.id;
END;
