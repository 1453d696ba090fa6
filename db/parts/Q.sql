-- group Q
CREATE TABLE IF NOT EXISTS newcustomer.tbl_trade_line_order (order_id INT AUTO_INCREMENT PRIMARY KEY, user_id VARCHAR(50),
  account_no VARCHAR(20), symbol VARCHAR(20), side CHAR(1), volume BIGINT, start_date DATE, start_price DECIMAL(12,2),
  end_date DATE, end_price DECIMAL(12,2), expire_date DATE, status VARCHAR(20), KEY (user_id));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_trade_line_accept_terms (user_id VARCHAR(50), accept_flag VARCHAR(10), log_time DATETIME);
