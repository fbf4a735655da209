-- The demo server's database named by the ConnectionDataDoctor setting.
CREATE TABLE crbank_tran (tranid INTEGER PRIMARY KEY, mybankid INT, Scth_bank_id INT, country_id INT);
INSERT INTO crbank_tran (mybankid, Scth_bank_id, country_id) VALUES (1, 1, 54), (2, 2, 21), (3, 7, 999);
CREATE TABLE bookingtransaction (bookingid INTEGER PRIMARY KEY, amount NUMERIC);
