-- group C
ALTER TABLE newcustomer.tbl_user ADD COLUMN IF NOT EXISTS nick_name VARCHAR(100);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_session_log_user (id INT AUTO_INCREMENT PRIMARY KEY, user_id VARCHAR(50),
  key_auth VARCHAR(100), status VARCHAR(10), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_i2trade_account (user_id VARCHAR(50), broker_id VARCHAR(10), account_no VARCHAR(30),
  account_type VARCHAR(10), PRIMARY KEY (user_id, account_no));
