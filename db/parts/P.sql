-- group P
CREATE TABLE IF NOT EXISTS newcustomer.tbl_smart_alert (user_id VARCHAR(50), symbol VARCHAR(20), message VARCHAR(500), alert_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_smart_alert_email (user_id VARCHAR(50) PRIMARY KEY, email VARCHAR(200));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_alert_memo (code VARCHAR(20) PRIMARY KEY, memo VARCHAR(500));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_message_box (user_id VARCHAR(50), sender VARCHAR(50), title VARCHAR(200), message TEXT,
  msg_type VARCHAR(20), link VARCHAR(300), device_token VARCHAR(300), platform VARCHAR(10), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_trade_disclaimer (user_id VARCHAR(50), broker VARCHAR(20), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_horizontal_trade (user_id VARCHAR(50), broker VARCHAR(20), account_no VARCHAR(20),
  symbol VARCHAR(20), side VARCHAR(5), volume BIGINT, price DECIMAL(12,2), result VARCHAR(100), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_send_order (user_id VARCHAR(50), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_graph_indicator (key_auth VARCHAR(100), indicator VARCHAR(50), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_stock_pickup (user_id VARCHAR(50), pickup VARCHAR(100), log_time DATETIME);
