-- The demo server's warehouse database of datadoctor.
CREATE TABLE bookingtransaction (bookingid INTEGER PRIMARY KEY, amount NUMERIC);
