-- bdLog.nbs: the UIDL lists of the new-mail-only header fetch. uidl stages this session's list,
-- last_uidl keeps each rule's list of the last run; both have the same columns in the same order.
CREATE TABLE uidl (Ruleid INTEGER, MsgNo INTEGER, Uidl TEXT);
CREATE TABLE last_uidl (Ruleid INTEGER, MsgNo INTEGER, Uidl TEXT);
