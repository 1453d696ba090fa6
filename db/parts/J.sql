-- group J
ALTER TABLE tfex.tbl_series ADD COLUMN IF NOT EXISTS instrument VARCHAR(10);
CREATE TABLE IF NOT EXISTS tfex.tbl_bid_offer (symbol VARCHAR(30), side CHAR(1), level INT, price DECIMAL(12,2), volume BIGINT,
  PRIMARY KEY (symbol, side, level));
CREATE TABLE IF NOT EXISTS tfex.tbl_trade_log (id INT AUTO_INCREMENT PRIMARY KEY, symbol VARCHAR(30), trade_time DATETIME,
  price DECIMAL(12,2), volume BIGINT, side CHAR(1));
CREATE TABLE IF NOT EXISTS tfex.tbl_contract (underlying VARCHAR(20) PRIMARY KEY, multiplier DECIMAL(12,2),
  initial_margin DECIMAL(12,2), maintenance_margin DECIMAL(12,2));
CREATE TABLE IF NOT EXISTS tfex.tbl_market_status (market VARCHAR(20) PRIMARY KEY, status VARCHAR(20), last_update DATETIME);
CREATE TABLE IF NOT EXISTS afet.tbl_series (symbol VARCHAR(30) PRIMARY KEY, prior DECIMAL(12,2), open DECIMAL(12,2),
  high DECIMAL(12,2), low DECIMAL(12,2), last DECIMAL(12,2), settle DECIMAL(12,2), volume BIGINT, oi BIGINT, last_update DATETIME);
CREATE TABLE IF NOT EXISTS afet.tbl_bid_offer LIKE tfex.tbl_bid_offer;
