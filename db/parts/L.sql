-- group L
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan (scan_id INT PRIMARY KEY, name VARCHAR(100), description VARCHAR(500));
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan_parameter (scan_id INT, param VARCHAR(50), name VARCHAR(100), default_value VARCHAR(50),
  PRIMARY KEY (scan_id, param));
CREATE TABLE IF NOT EXISTS prs.tbl_total_scan_element (element VARCHAR(50) PRIMARY KEY, description VARCHAR(200));
CREATE TABLE IF NOT EXISTS prs.tbl_indicator_maker (name VARCHAR(50) PRIMARY KEY, formula VARCHAR(500));
