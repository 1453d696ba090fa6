-- Mutual funds, their NAV by date, the screener's choices and the log of fund tags asked for.
CREATE TABLE IF NOT EXISTS psims.tbl_fund (fund_code VARCHAR(30) PRIMARY KEY, name VARCHAR(200), category VARCHAR(50), broker VARCHAR(100));
CREATE TABLE IF NOT EXISTS psims.tbl_fund_nav (fund_code VARCHAR(30), nav_date DATE, nav DECIMAL(14,4), PRIMARY KEY (fund_code, nav_date));
CREATE TABLE IF NOT EXISTS psims.tbl_fund_screener_parameter (param_group VARCHAR(30), code VARCHAR(30), name VARCHAR(100),
  PRIMARY KEY (param_group, code));
CREATE TABLE IF NOT EXISTS psims.tbl_log_fund_tag (tag VARCHAR(100), log_time DATETIME);
