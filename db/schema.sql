-- Databases, the service's user and tables. Runs again over an existing database.
CREATE DATABASE IF NOT EXISTS prs CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS psims CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS tfex CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS afet CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS html5 CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS newcustomer CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'backend'@'localhost' IDENTIFIED BY 'backend';
CREATE USER IF NOT EXISTS 'backend'@'127.0.0.1' IDENTIFIED BY 'backend';
GRANT ALL ON prs.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON psims.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON tfex.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON afet.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON html5.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON newcustomer.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';

-- SET prices: the current quote of each symbol and index, daily prices, best bids and offers, trades.
CREATE TABLE IF NOT EXISTS prs.tbl_stock (symbol VARCHAR(20) PRIMARY KEY, market VARCHAR(10), sector VARCHAR(20), industry VARCHAR(20),
  sec_type VARCHAR(5), prior DECIMAL(12,2), open DECIMAL(12,2), high DECIMAL(12,2), low DECIMAL(12,2), last DECIMAL(12,2),
  volume BIGINT, value DECIMAL(20,2), listed_share BIGINT, last_update DATETIME);
CREATE TABLE IF NOT EXISTS prs.tbl_index (symbol VARCHAR(20) PRIMARY KEY, market VARCHAR(10), prior DECIMAL(12,2), open DECIMAL(12,2),
  high DECIMAL(12,2), low DECIMAL(12,2), last DECIMAL(12,2), volume BIGINT, value DECIMAL(20,2), last_update DATETIME);
CREATE TABLE IF NOT EXISTS prs.tbl_daily_price (symbol VARCHAR(20), trade_date DATE, open DECIMAL(12,2), high DECIMAL(12,2),
  low DECIMAL(12,2), close DECIMAL(12,2), volume BIGINT, value DECIMAL(20,2), PRIMARY KEY (symbol, trade_date));
CREATE TABLE IF NOT EXISTS prs.tbl_bid_offer (symbol VARCHAR(20), side CHAR(1), level INT, price DECIMAL(12,2), volume BIGINT,
  PRIMARY KEY (symbol, side, level));
CREATE TABLE IF NOT EXISTS prs.tbl_trade_log (id INT AUTO_INCREMENT PRIMARY KEY, symbol VARCHAR(20), trade_time DATETIME,
  price DECIMAL(12,2), volume BIGINT, side CHAR(1));

-- Companies and their statements; quarter 0 is the whole year.
CREATE TABLE IF NOT EXISTS psims.tbl_company (comid INT PRIMARY KEY, symbol VARCHAR(20) UNIQUE, name_th VARCHAR(200), name_en VARCHAR(200));
CREATE TABLE IF NOT EXISTS psims.tbl_financial (symbol VARCHAR(20), year INT, quarter INT, revenue DECIMAL(20,2), net_profit DECIMAL(20,2),
  total_assets DECIMAL(20,2), total_liabilities DECIMAL(20,2), equity DECIMAL(20,2), eps DECIMAL(12,4), book_value DECIMAL(12,4),
  PRIMARY KEY (symbol, year, quarter));

-- TFEX series with their current quote, and daily prices.
CREATE TABLE IF NOT EXISTS tfex.tbl_series (symbol VARCHAR(30) PRIMARY KEY, underlying VARCHAR(20), series_type CHAR(1),
  strike DECIMAL(12,2), expire_date DATE, prior DECIMAL(12,2), open DECIMAL(12,2), high DECIMAL(12,2), low DECIMAL(12,2),
  last DECIMAL(12,2), settle DECIMAL(12,2), volume BIGINT, oi BIGINT, last_update DATETIME);
CREATE TABLE IF NOT EXISTS tfex.tbl_daily_price (symbol VARCHAR(30), trade_date DATE, open DECIMAL(12,2), high DECIMAL(12,2),
  low DECIMAL(12,2), close DECIMAL(12,2), volume BIGINT, oi BIGINT, PRIMARY KEY (symbol, trade_date));

-- Users and web sessions.
CREATE TABLE IF NOT EXISTS newcustomer.tbl_user (user_id VARCHAR(50) PRIMARY KEY, password VARCHAR(100), full_name VARCHAR(200),
  email VARCHAR(200), subscribe_code VARCHAR(50), expire_date DATE);
CREATE TABLE IF NOT EXISTS html5.tbl_trans_authentication (user_id VARCHAR(50) PRIMARY KEY, session_web_id VARCHAR(100));

-- Logs.
CREATE TABLE IF NOT EXISTS newcustomer.temp_log_user (user_id VARCHAR(100), symbol VARCHAR(20), period VARCHAR(10), start_date DATE,
  end_date DATE, client_ip_address VARCHAR(50), timestamp DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_request (key_auth VARCHAR(100), cmd VARCHAR(50), param TEXT, log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_request_length (key_auth VARCHAR(100), cmd VARCHAR(50), byte_length INT, log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_user_interest_symbol (key_auth VARCHAR(100), feature VARCHAR(50), symbol VARCHAR(200), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_superior (key_auth VARCHAR(100), code INT, log_time DATETIME);
