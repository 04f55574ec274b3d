-- PR-MMM.dbm schema: every table the programs read or write, with the rows they need to start.
-- The database stand-in (stubs/OleDb) makes PR-MMM.dbm from this file when the file is missing.
-- Columns are named as the entity classes' FLD_ fields (without FLD_); text fields are text columns, which the
-- stand-in makes compare without case, as Jet's do.
-- The mail_list_<campaign id> tables are made by the program itself.

CREATE TABLE campaign (
  CAMPAIGN_ID TEXT(255) NOT NULL PRIMARY KEY,
  CAMPAIGN_NAME TEXT(255),
  CAMPAIGN_DESC TEXT(255),
  CREATE_DTTM DATETIME,
  EMAIL_TYPE TEXT(255),
  SEND_TYPE TEXT(255),
  SENDER_NAME TEXT(255),
  SEND_FROM TEXT(255),
  BOUNCE_SEND_FROM TEXT(255),
  REPLY_TO TEXT(255),
  HANDLING_TYPE TEXT(255),
  EMAIL_SUBJECT TEXT(255),
  EMAIL_CONTENT LONGTEXT,
  IGNORE_OPT_OUT TEXT(255),
  SUCCESS_COUNT INTEGER,
  FAIL_COUNT INTEGER,
  LAST_MODIFY_DTTM DATETIME
);

CREATE TABLE Attachment (
  CAMPAIGN_ID TEXT(255) NOT NULL,
  FILE_PATH TEXT(255),
  LAST_MODIFY_DTTM DATETIME
);

CREATE TABLE mail_server_config_list (
  SERVER_TYPE TEXT(255) NOT NULL PRIMARY KEY,
  CONNECTSSL TEXT(255),
  OUPOUTSSL TEXT(255),
  HARDBOUNCESSL TEXT(255),
  SETTING_1 TEXT(255),
  SETTING_2 TEXT(255),
  SETTING_3 TEXT(255),
  SETTING_4 TEXT(255),
  SETTING_5 TEXT(255),
  SETTING_6 TEXT(255),
  SETTING_7 TEXT(255),
  SETTING_8 TEXT(255),
  SETTING_9 TEXT(255),
  SETTING_10 TEXT(255),
  SETTING_11 TEXT(255),
  SETTING_12 TEXT(255),
  SETTING_13 TEXT(255),
  SETTING_14 TEXT(255),
  SETTING_15 TEXT(255),
  SETTING_16 TEXT(255),
  SETTING_17 TEXT(255),
  SETTING_18 TEXT(255),
  SETTING_19 TEXT(255),
  SETTING_20 TEXT(255),
  SETTING_21 TEXT(255),
  SETTING_22 TEXT(255),
  SETTING_23 TEXT(255),
  SETTING_24 TEXT(255),
  SETTING_25 TEXT(255),
  SETTING_26 TEXT(255),
  SETTING_27 TEXT(255),
  SETTING_28 TEXT(255),
  SETTING_29 TEXT(255),
  SETTING_30 TEXT(255),
  SETTING_31 TEXT(255),
  SETTING_32 TEXT(255),
  SETTING_33 TEXT(255),
  SETTING_34 TEXT(255),
  SETTING_35 TEXT(255),
  SETTING_36 TEXT(255),
  SETTING_37 TEXT(255),
  SETTING_38 TEXT(255),
  SETTING_39 TEXT(255),
  SETTING_40 TEXT(255),
  SETTING_41 TEXT(255),
  SETTING_42 TEXT(255),
  SETTING_43 TEXT(255),
  SETTING_44 TEXT(255),
  SETTING_45 TEXT(255),
  SETTING_46 TEXT(255),
  SETTING_47 TEXT(255),
  SETTING_48 TEXT(255),
  SETTING_49 TEXT(255),
  SETTING_50 TEXT(255)
);

-- SMTP on this machine; bounce and opt-out mailboxes (POP3) on this machine, both handlings off;
-- sending speed 5 (SETTING_14), BCC rate 20 (SETTING_15).
INSERT INTO mail_server_config_list (SERVER_TYPE, CONNECTSSL, OUPOUTSSL, HARDBOUNCESSL, SETTING_1, SETTING_4, SETTING_7, SETTING_10, SETTING_11, SETTING_12, SETTING_14, SETTING_15, SETTING_18, SETTING_21, SETTING_22, SETTING_23, SETTING_24, SETTING_26, SETTING_27, SETTING_30, SETTING_31, SETTING_32, SETTING_33, SETTING_34, SETTING_35)
  VALUES ('SMTP', '0', '0', '0', '127.0.0.1', '127.0.0.1', '127.0.0.1', '25', '110', '110', '5', '20', '0', '0', 'Unsubscribe', 'Unsubscribe From Mailing List', '0', '0', '127.0.0.1', '110', '40', '15', '0', 'UTF-8', 'Quoated Printable');

-- Sending speeds 0 (slowest) to 8 (fastest), as the configuration form's track bar; 5 is the default.
-- BLOCK_SIZE mails per block, SEND_INTERVAL seconds between mails, BLOCK_INTERVAL seconds between blocks.
CREATE TABLE send_speed (
  SPEED_ID INTEGER NOT NULL PRIMARY KEY,
  BLOCK_SIZE INTEGER,
  SEND_INTERVAL INTEGER,
  BLOCK_INTERVAL INTEGER,
  IS_DEFAULT TEXT(255)
);
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (0, 10, 10, 300, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (1, 20, 8, 240, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (2, 30, 6, 180, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (3, 40, 5, 120, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (4, 50, 4, 90, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (5, 100, 2, 60, '1');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (6, 200, 1, 30, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (7, 500, 1, 10, '0');
INSERT INTO send_speed (SPEED_ID, BLOCK_SIZE, SEND_INTERVAL, BLOCK_INTERVAL, IS_DEFAULT) VALUES (8, 1000, 0, 0, '0');

-- Phrases that mark a returned mail as a hard (BOUNCE_TYPE '0') or soft ('1') bounce, matched in any case.
CREATE TABLE bounce_msg_list (
  BOUNCE_MSG TEXT(255) NOT NULL PRIMARY KEY,
  BOUNCE_TYPE TEXT(255)
);
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('user unknown', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('unknown user', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('no such user', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('mailbox unavailable', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('mailbox not found', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('does not exist', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('recipient address rejected', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('invalid recipient', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('account has been disabled', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('host unknown', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('domain not found', '0');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('mailbox full', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('mailbox is full', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('over quota', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('quota exceeded', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('insufficient storage', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('temporarily', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('try again later', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('message size exceeds', '1');
INSERT INTO bounce_msg_list (BOUNCE_MSG, BOUNCE_TYPE) VALUES ('connection timed out', '1');

-- Running numbers (SequenceCatalog); campaigns and the undetermined bounce and opt-out mails are numbered from here.
CREATE TABLE sys_running_no (
  RUNNING_CD TEXT(255) NOT NULL PRIMARY KEY,
  RUNNING_DESC TEXT(255),
  LAST_USED_NO INTEGER,
  MIN_VALUE INTEGER,
  MAX_VALUE INTEGER,
  IS_RECYCLE INTEGER,
  INCREMENT_BY INTEGER,
  LAST_MODIFY_DTTM DATETIME
);
INSERT INTO sys_running_no (RUNNING_CD, RUNNING_DESC, LAST_USED_NO, MIN_VALUE, MAX_VALUE, IS_RECYCLE, INCREMENT_BY)
  VALUES ('bounceUndetermineID', 'Undetermined bounce mail', 0, 1, 9999999999, 1, 1);
INSERT INTO sys_running_no (RUNNING_CD, RUNNING_DESC, LAST_USED_NO, MIN_VALUE, MAX_VALUE, IS_RECYCLE, INCREMENT_BY)
  VALUES ('optOutUndetermineID', 'Undetermined opt-out mail', 0, 1, 9999999999, 1, 1);
-- Campaign ids (CampaignRO.RUNTYPE_CAMPAIGN_ID): a saved new campaign takes the next one.
INSERT INTO sys_running_no (RUNNING_CD, RUNNING_DESC, LAST_USED_NO, MIN_VALUE, MAX_VALUE, IS_RECYCLE, INCREMENT_BY)
  VALUES ('campaignID', 'Campaign', 0, 1, 9999999999, 0, 1);

-- Bounced addresses with their counts (BounceListRO).
CREATE TABLE bounce_list (
  EMAIL TEXT(255) NOT NULL PRIMARY KEY,
  BOUNCE_TYPE TEXT(255),
  COUNT_HARD_BOUNCE INTEGER,
  COUNT_SOFT_BOUNCE INTEGER,
  EMAIL_SUBJECT TEXT(255),
  EMAIL_CONTENT LONGTEXT,
  LAST_MODIFY_DTTM DATETIME
);

-- Addresses never counted as bounced (BounceExcludeListRO).
CREATE TABLE bounce_exclude_list (
  EMAIL TEXT(255) NOT NULL PRIMARY KEY,
  LAST_MODIFY_DTTM DATETIME
);

-- Returned mails not recognised as hard or soft bounces (BounceUndetermineListRO); EMAIL_ID is a running number.
CREATE TABLE bounce_undetermine_list (
  EMAIL_ID TEXT(255) NOT NULL PRIMARY KEY,
  EMAIL_SENT_FROM TEXT(255),
  EMAIL_SUBJECT TEXT(255),
  EMAIL_CONTENT LONGTEXT,
  LAST_MODIFY_DTTM DATETIME
);

-- Opted-out addresses (OptOutRO); OPT_OUT_TYPE '0' by the application, '1' by the user.
CREATE TABLE opt_out_list (
  EMAIL TEXT(255) NOT NULL PRIMARY KEY,
  OPT_OUT_TYPE TEXT(255),
  LAST_MODIFY_DTTM DATETIME
);

-- Opt-out mails whose address could not be read (OptOutUndetermineListRO).
CREATE TABLE opt_out_undetermine_list (
  EMAIL_ID TEXT(255) NOT NULL PRIMARY KEY,
  EMAIL_SENT_FROM TEXT(255),
  EMAIL_SUBJECT TEXT(255),
  EMAIL_CONTENT LONGTEXT,
  LAST_MODIFY_DTTM DATETIME
);

-- Database backups made by the backup tool (BackupRestoreRO).
CREATE TABLE backup_list (
  BACKUP_NAME TEXT(255) NOT NULL PRIMARY KEY,
  LAST_MODIFY_DTTM DATETIME
);
