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
  price DECIMAL(12,2), volume BIGINT, side CHAR(1), trade_type VARCHAR(2) NOT NULL DEFAULT '');

-- Companies and their statements; quarter 0 is the whole year.
CREATE TABLE IF NOT EXISTS psims.tbl_company (comid INT PRIMARY KEY, symbol VARCHAR(20) UNIQUE, name_th VARCHAR(200), name_en VARCHAR(200),
  ir_url VARCHAR(200), fiscal_year_end VARCHAR(5));
CREATE TABLE IF NOT EXISTS psims.tbl_financial (symbol VARCHAR(20), year INT, quarter INT, revenue DECIMAL(20,2), net_profit DECIMAL(20,2),
  total_assets DECIMAL(20,2), total_liabilities DECIMAL(20,2), equity DECIMAL(20,2), eps DECIMAL(12,4), book_value DECIMAL(12,4),
  PRIMARY KEY (symbol, year, quarter));

-- TFEX series with their current quote, and daily prices.
CREATE TABLE IF NOT EXISTS tfex.tbl_series (symbol VARCHAR(30) PRIMARY KEY, underlying VARCHAR(20), series_type CHAR(1),
  strike DECIMAL(12,2), expire_date DATE, prior DECIMAL(12,2), open DECIMAL(12,2), high DECIMAL(12,2), low DECIMAL(12,2),
  last DECIMAL(12,2), settle DECIMAL(12,2), volume BIGINT, oi BIGINT, last_update DATETIME, instrument VARCHAR(10));
CREATE TABLE IF NOT EXISTS tfex.tbl_daily_price (symbol VARCHAR(30), trade_date DATE, open DECIMAL(12,2), high DECIMAL(12,2),
  low DECIMAL(12,2), close DECIMAL(12,2), volume BIGINT, oi BIGINT, PRIMARY KEY (symbol, trade_date));

-- Users and web sessions.
CREATE TABLE IF NOT EXISTS newcustomer.tbl_user (user_id VARCHAR(50) PRIMARY KEY, password VARCHAR(100) COLLATE utf8mb4_nopad_bin, full_name VARCHAR(200),
  email VARCHAR(200), subscribe_code VARCHAR(50), expire_date DATE, nick_name VARCHAR(100));
CREATE TABLE IF NOT EXISTS html5.tbl_trans_authentication (user_id VARCHAR(50) PRIMARY KEY, session_web_id VARCHAR(100) COLLATE utf8mb4_nopad_bin);

-- Logs.
CREATE TABLE IF NOT EXISTS newcustomer.temp_log_user (user_id VARCHAR(100), symbol VARCHAR(20), period VARCHAR(10), start_date DATE,
  end_date DATE, client_ip_address VARCHAR(50), timestamp DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_request (key_auth VARCHAR(100), cmd VARCHAR(50), param TEXT, log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_request_length (key_auth VARCHAR(100), cmd VARCHAR(50), byte_length INT, log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_user_interest_symbol (key_auth VARCHAR(100), feature VARCHAR(50), symbol VARCHAR(200), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_superior (key_auth VARCHAR(100), code INT, log_time DATETIME);

-- Utility commands and file web methods
CREATE TABLE IF NOT EXISTS prs.tbl_query_meaning (cmd VARCHAR(50) PRIMARY KEY, meaning VARCHAR(500));

-- Sign-in sessions, take-over and i2Trade accounts
CREATE TABLE IF NOT EXISTS newcustomer.tbl_session_log_user (id INT AUTO_INCREMENT PRIMARY KEY, user_id VARCHAR(50),
  key_auth VARCHAR(100), status VARCHAR(10), log_time DATETIME);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_i2trade_account (user_id VARCHAR(50), broker_id VARCHAR(10), account_no VARCHAR(30),
  account_type VARCHAR(10), PRIMARY KEY (user_id, account_no));

-- Permissions, app configuration, brokers and initial data
CREATE TABLE IF NOT EXISTS newcustomer.tbl_config_item (owner VARCHAR(50), kind VARCHAR(20), name VARCHAR(50), value VARCHAR(200),
  PRIMARY KEY (owner, kind, name));
CREATE TABLE IF NOT EXISTS html5.tbl_config_item LIKE newcustomer.tbl_config_item;
CREATE TABLE IF NOT EXISTS newcustomer.tbl_quick_link (tab VARCHAR(20), quick_id VARCHAR(20), name VARCHAR(100), link VARCHAR(200),
  PRIMARY KEY (tab, quick_id));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_product_service (product_id VARCHAR(20) PRIMARY KEY, name VARCHAR(100), link VARCHAR(200));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_broker (broker_id VARCHAR(10) PRIMARY KEY, name VARCHAR(100), thai_app CHAR(1) NOT NULL DEFAULT 'N',
  admin_service VARCHAR(200) NOT NULL DEFAULT '');
CREATE TABLE IF NOT EXISTS newcustomer.tbl_broker_message (broker_id VARCHAR(10), msg_time DATETIME, message VARCHAR(1000));

-- News, IR and video
-- News and IR (PSIMS); live shows, videos and the news read log (NEWCUSTOMER).
CREATE TABLE IF NOT EXISTS psims.tbl_news (news_id INT PRIMARY KEY, news_date DATETIME, symbol VARCHAR(20), source VARCHAR(20),
  news_type VARCHAR(20), category VARCHAR(20), headline VARCHAR(500), content TEXT);
CREATE TABLE IF NOT EXISTS psims.tbl_news_source (source VARCHAR(20) PRIMARY KEY, name VARCHAR(100));
CREATE TABLE IF NOT EXISTS psims.tbl_news_user_source (user_id VARCHAR(50), source VARCHAR(20), PRIMARY KEY (user_id, source));
CREATE TABLE IF NOT EXISTS psims.tbl_investor_station (symbol VARCHAR(20), show_time DATETIME, title VARCHAR(200), file VARCHAR(200),
  PRIMARY KEY (symbol, show_time));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_live (channel VARCHAR(20), title VARCHAR(200), start_time DATETIME, end_time DATETIME,
  stream VARCHAR(200), PRIMARY KEY (channel, start_time));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_video (video_id INT PRIMARY KEY, category VARCHAR(50), title VARCHAR(200), file VARCHAR(200),
  video_date DATETIME, views INT);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_news (user_id VARCHAR(50), news_id INT, symbol VARCHAR(20), source VARCHAR(20), log_time DATETIME);

-- SET quotes, bid/offer and symbol information
CREATE TABLE IF NOT EXISTS prs.tbl_index_member (index_symbol VARCHAR(20), symbol VARCHAR(20), PRIMARY KEY (index_symbol, symbol));
CREATE TABLE IF NOT EXISTS prs.tbl_warrant (symbol VARCHAR(20) PRIMARY KEY, underlying VARCHAR(20), exercise_price DECIMAL(12,2),
  exercise_ratio DECIMAL(12,4), expire_date DATE);
CREATE TABLE IF NOT EXISTS prs.tbl_spread (price_from DECIMAL(12,2) PRIMARY KEY, price_to DECIMAL(12,2), spread DECIMAL(12,2));
INSERT IGNORE INTO prs.tbl_spread VALUES (0,2,0.01),(2,5,0.02),(5,10,0.05),(10,25,0.1),(25,100,0.25),(100,200,0.5),(200,400,1),(400,99999,2);
CREATE TABLE IF NOT EXISTS prs.tbl_default_symbol (seq INT PRIMARY KEY, symbol VARCHAR(20));
CREATE TABLE IF NOT EXISTS psims.tbl_director (symbol VARCHAR(20), seq INT, name_th VARCHAR(200), name_en VARCHAR(200),
  position_th VARCHAR(200), position_en VARCHAR(200), PRIMARY KEY (symbol, seq));
CREATE TABLE IF NOT EXISTS afet.tbl_symbol_toru (symbol VARCHAR(30) PRIMARY KEY);

-- SET indices, sectors, impact and world markets
-- World markets: kind I index, X exchange rate, C commodity.
CREATE TABLE IF NOT EXISTS prs.tbl_world_market (symbol VARCHAR(20) PRIMARY KEY, kind CHAR(1), prior DECIMAL(14,4), last DECIMAL(14,4), last_update DATETIME);

-- Market status, trading calendar, symbol lists and trade summaries
CREATE TABLE IF NOT EXISTS prs.tbl_market_status (market VARCHAR(10) PRIMARY KEY, status VARCHAR(10), last_update DATETIME);
CREATE TABLE IF NOT EXISTS prs.tbl_market_status_ref (market VARCHAR(10), status VARCHAR(10), description VARCHAR(100), PRIMARY KEY (market, status));
CREATE TABLE IF NOT EXISTS prs.tbl_trading_session (market VARCHAR(10), session VARCHAR(10), start_time TIME, end_time TIME, PRIMARY KEY (market, session));
-- Holidays of a market (SET, TFEX) or of a symbol with a calendar of its own.
CREATE TABLE IF NOT EXISTS prs.tbl_holiday (symbol VARCHAR(30), holiday DATE, description VARCHAR(200), PRIMARY KEY (symbol, holiday));

-- Rankings and most active
CREATE TABLE IF NOT EXISTS prs.tbl_nvdr_trade (symbol VARCHAR(20), trade_date DATE, buy_volume BIGINT, sell_volume BIGINT,
  buy_value DECIMAL(20,2), sell_value DECIMAL(20,2), PRIMARY KEY (symbol, trade_date));

-- TFEX and AFET derivatives
CREATE TABLE IF NOT EXISTS tfex.tbl_bid_offer (symbol VARCHAR(30), side CHAR(1), level INT, price DECIMAL(12,2), volume BIGINT,
  PRIMARY KEY (symbol, side, level));
CREATE TABLE IF NOT EXISTS tfex.tbl_trade_log (id INT AUTO_INCREMENT PRIMARY KEY, symbol VARCHAR(30), trade_time DATETIME,
  price DECIMAL(12,2), volume BIGINT, side CHAR(1));
CREATE TABLE IF NOT EXISTS tfex.tbl_contract (underlying VARCHAR(20) PRIMARY KEY, multiplier DECIMAL(12,2),
  initial_margin DECIMAL(12,2), maintenance_margin DECIMAL(12,2));
CREATE TABLE IF NOT EXISTS afet.tbl_series (symbol VARCHAR(30) PRIMARY KEY, prior DECIMAL(12,2), open DECIMAL(12,2),
  high DECIMAL(12,2), low DECIMAL(12,2), last DECIMAL(12,2), settle DECIMAL(12,2), volume BIGINT, oi BIGINT, last_update DATETIME);
CREATE TABLE IF NOT EXISTS afet.tbl_bid_offer LIKE tfex.tbl_bid_offer;

-- Graphs, trade log and price analysis
CREATE TABLE IF NOT EXISTS prs.tbl_graph_command (command VARCHAR(20) PRIMARY KEY, description VARCHAR(200));

-- Technical scans and indicators
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan (scan_id INT PRIMARY KEY, name VARCHAR(100), description VARCHAR(500));
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan_parameter (scan_id INT, param VARCHAR(50), name VARCHAR(100), default_value VARCHAR(50),
  PRIMARY KEY (scan_id, param));
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan_element (element VARCHAR(50) PRIMARY KEY, description VARCHAR(200));
CREATE TABLE IF NOT EXISTS prs.tbl_indicator_maker (name VARCHAR(50) PRIMARY KEY, formula VARCHAR(500));

-- Fundamentals and financial analysis
CREATE TABLE IF NOT EXISTS psims.tbl_dividend (symbol VARCHAR(20), year INT, xd_date DATE, dps DECIMAL(12,4), PRIMARY KEY (symbol, xd_date));
CREATE TABLE IF NOT EXISTS psims.tbl_form56 (symbol VARCHAR(20), year INT, url VARCHAR(300), PRIMARY KEY (symbol, year));
CREATE TABLE IF NOT EXISTS psims.tbl_form246 (symbol VARCHAR(20), report_date DATE, holder VARCHAR(200), action VARCHAR(20), percent DECIMAL(8,4));
CREATE TABLE IF NOT EXISTS psims.tbl_forecast (symbol VARCHAR(20), year INT, broker VARCHAR(50), eps DECIMAL(12,4), target_price DECIMAL(12,2), PRIMARY KEY (symbol, year, broker));
CREATE TABLE IF NOT EXISTS psims.tbl_fg_score (symbol VARCHAR(20), year INT, quarter INT, f_score INT, g_score INT, PRIMARY KEY (symbol, year, quarter));
CREATE TABLE IF NOT EXISTS psims.tbl_fundamental_status (code VARCHAR(20) PRIMARY KEY, detail VARCHAR(500));

-- Mutual funds
-- Mutual funds, their NAV by date, the screener's choices and the log of fund tags asked for.
CREATE TABLE IF NOT EXISTS psims.tbl_fund (fund_code VARCHAR(30) PRIMARY KEY, name VARCHAR(200), category VARCHAR(50), broker VARCHAR(100));
CREATE TABLE IF NOT EXISTS psims.tbl_fund_nav (fund_code VARCHAR(30), nav_date DATE, nav DECIMAL(14,4), PRIMARY KEY (fund_code, nav_date));
CREATE TABLE IF NOT EXISTS psims.tbl_fund_screener_parameter (param_group VARCHAR(30), code VARCHAR(30), name VARCHAR(100),
  PRIMARY KEY (param_group, code));
CREATE TABLE IF NOT EXISTS psims.tbl_log_fund_tag (tag VARCHAR(100), log_time DATETIME);

-- Templates and HTML5 layouts
CREATE TABLE IF NOT EXISTS html5.tbl_template (user_id VARCHAR(50), template_type VARCHAR(50), template_name VARCHAR(100),
  template_data MEDIUMTEXT, update_time DATETIME, PRIMARY KEY (user_id, template_type, template_name));
CREATE TABLE IF NOT EXISTS html5.tbl_html5_user (user_id VARCHAR(50) PRIMARY KEY, template MEDIUMTEXT, set_flow CHAR(1),
  general_config TEXT, standard_template VARCHAR(100));
CREATE TABLE IF NOT EXISTS html5.tbl_startup_window (user_id VARCHAR(50), template_name VARCHAR(100), window_id VARCHAR(50),
  window_type VARCHAR(50), window_config TEXT, PRIMARY KEY (user_id, template_name, window_id));

-- Smart alerts, message box, usage logs and data feeds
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

-- Trade line orders
CREATE TABLE IF NOT EXISTS newcustomer.tbl_trade_line_order (order_id INT AUTO_INCREMENT PRIMARY KEY, user_id VARCHAR(50),
  account_no VARCHAR(20), symbol VARCHAR(20), side CHAR(1), volume BIGINT, start_date DATE, start_price DECIMAL(12,2),
  end_date DATE, end_price DECIMAL(12,2), expire_date DATE, status VARCHAR(20), KEY (user_id));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_trade_line_accept_terms (user_id VARCHAR(50), accept_flag VARCHAR(10), log_time DATETIME);
