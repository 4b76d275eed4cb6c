-- The lab database, made at build time with: sqlite3 ccnasecurity-quatetro.mdb < ccnasecurity-quatetro.sql
-- Whole numbers are INT (read back as Int32), text is TEXT COLLATE NOCASE (Jet compares text
-- ignoring case), yes/no is BOOLEAN NOT NULL DEFAULT 0. Column positions matter where the code
-- reads by index (see the design notes, database.md section 3). Text defaults to 'UA' (unassigned)
-- where the code inserts part of a row and reads the rest.

-- Static rows: the variables of each device; they become the rows of routervariables.
-- Exactly one 'hostname' row. telnetsession_id and linevty_pass, if added, go before hostname.
CREATE TABLE config_template (Config_Variable TEXT COLLATE NOCASE);
INSERT INTO config_template VALUES ('hostname');
INSERT INTO config_template VALUES ('default_gateway');
-- Shown by the dashboard ("Home").
INSERT INTO config_template VALUES ('hardware_version'), ('serial_number'), ('firmware_version'), ('software_version'),
  ('mac_address_range');

-- Dropped and made again from config_template at every start; one text column per device.
CREATE TABLE routervariables (Config_Variable TEXT COLLATE NOCASE);

-- Devices and interfaces, filled from defaultr.exp.
CREATE TABLE device (dev_index INT DEFAULT 0, Dev_cat TEXT COLLATE NOCASE, Device_Name TEXT COLLATE NOCASE);
CREATE TABLE rout_dev (dev_no INT, dev_name TEXT COLLATE NOCASE);
CREATE TABLE route_ip (
  rip_index INT DEFAULT 0, nwnum TEXT COLLATE NOCASE DEFAULT 'UA', int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip TEXT COLLATE NOCASE DEFAULT 'UA', mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA', next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'UA', int_status BOOLEAN NOT NULL DEFAULT 0, ref INT DEFAULT 0,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA', metric INT DEFAULT 0, in_acl_num INT DEFAULT -1, out_acl_num INT DEFAULT -1,
  nat_inside_int BOOLEAN NOT NULL DEFAULT 0, nat_outside_int BOOLEAN NOT NULL DEFAULT 0,
  l2_isdn BOOLEAN NOT NULL DEFAULT 0, l2_frame BOOLEAN NOT NULL DEFAULT 0);
-- ospf_dev needs exactly 7 columns: the code reads ospf_dev joined with ospf_ip by position.
CREATE TABLE ospf_dev (dev_no INT, dev_name TEXT COLLATE NOCASE, device_id TEXT COLLATE NOCASE DEFAULT 'UA',
  virtual_link BOOLEAN NOT NULL DEFAULT 0, transit_area INT DEFAULT 0, vlink_to_router TEXT COLLATE NOCASE DEFAULT 'UA',
  proc_id INT DEFAULT 0);
-- ospf_ip: as route_ip up to ref; int_area_num at 15, in_acl_num at 22, out_acl_num at 23.
CREATE TABLE ospf_ip (
  rip_index INT DEFAULT 0, nwnum TEXT COLLATE NOCASE DEFAULT 'UA', int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip TEXT COLLATE NOCASE DEFAULT 'UA', mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA', next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'UA', int_status BOOLEAN NOT NULL DEFAULT 0, ref INT DEFAULT 0,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA', metric INT DEFAULT 0, nat_inside_int BOOLEAN NOT NULL DEFAULT 0,
  int_area_num INT DEFAULT 0, nat_outside_int BOOLEAN NOT NULL DEFAULT 0,
  l2_isdn BOOLEAN NOT NULL DEFAULT 0, l2_frame BOOLEAN NOT NULL DEFAULT 0,
  int_area_type TEXT COLLATE NOCASE DEFAULT 'UA', con_to_backbone BOOLEAN NOT NULL DEFAULT 0,
  nxt_int_area_num INT DEFAULT 0, in_acl_num INT DEFAULT -1, out_acl_num INT DEFAULT -1,
  nxt_int_area_type TEXT COLLATE NOCASE DEFAULT 'UA', nxt_con_to_backbone BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE eigrp_dev (dev_no INT, dev_name TEXT COLLATE NOCASE);
CREATE TABLE eigrp_ip (
  rip_index INT DEFAULT 0, nwnum TEXT COLLATE NOCASE DEFAULT 'UA', int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip TEXT COLLATE NOCASE DEFAULT 'UA', mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA', next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'UA', int_status BOOLEAN NOT NULL DEFAULT 0, ref INT DEFAULT 0,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA', metric INT DEFAULT 0, in_acl_num INT DEFAULT -1, out_acl_num INT DEFAULT -1,
  nat_inside_int BOOLEAN NOT NULL DEFAULT 0, nat_outside_int BOOLEAN NOT NULL DEFAULT 0,
  l2_isdn BOOLEAN NOT NULL DEFAULT 0, l2_frame BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE bgp_dev (dev_no INT, dev_name TEXT COLLATE NOCASE);
CREATE TABLE bgp_ip (
  bgp_index INT DEFAULT 0, nwnum TEXT COLLATE NOCASE DEFAULT 'UA', int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_add TEXT COLLATE NOCASE DEFAULT 'UA', mask_add TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA', next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'UA', int_status BOOLEAN NOT NULL DEFAULT 0, ref INT DEFAULT 0,
  as_number INT DEFAULT 0, local_pref INT DEFAULT 0);
CREATE TABLE frame_device (dev_no INT, dev_name TEXT COLLATE NOCASE);
CREATE TABLE frame_ip (int_index INT, int_name TEXT COLLATE NOCASE, ref INT);
CREATE TABLE frame_map (id INTEGER PRIMARY KEY, subint_num TEXT COLLATE NOCASE DEFAULT 'NA',
  subint_ip TEXT COLLATE NOCASE DEFAULT 'UA', subint_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol_name TEXT COLLATE NOCASE DEFAULT 'UA', dest_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  dlci_num TEXT COLLATE NOCASE DEFAULT 'UA', broadcast BOOLEAN NOT NULL DEFAULT 0,
  frame_type TEXT COLLATE NOCASE DEFAULT 'NA', encap_short TEXT COLLATE NOCASE DEFAULT 'UA',
  shutdown BOOLEAN NOT NULL DEFAULT 0, description TEXT COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE nat_dev (dev_no INT, dev_name TEXT COLLATE NOCASE, nat_status BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE nat_inout (inside_local TEXT COLLATE NOCASE DEFAULT 'UA', inside_global TEXT COLLATE NOCASE DEFAULT 'UA',
  outside_local TEXT COLLATE NOCASE DEFAULT 'UA', outside_global TEXT COLLATE NOCASE DEFAULT 'UA',
  in_gl_rprot TEXT COLLATE NOCASE DEFAULT 'UA', out_gl_rprot TEXT COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE int_device (int_index INT, dev_name TEXT COLLATE NOCASE);
-- int_det: 1 int_name, 2 address, 3 mask, 4-6 status, 7 description, 9 encapsulation, 11 CDP state, 13 LMI type.
CREATE TABLE int_det (int_index INT DEFAULT 0, int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_address TEXT COLLATE NOCASE DEFAULT 'UA', mask_address TEXT COLLATE NOCASE DEFAULT 'UA',
  shutdown TEXT COLLATE NOCASE DEFAULT 'UA', line TEXT COLLATE NOCASE DEFAULT 'UA', prot TEXT COLLATE NOCASE DEFAULT 'UA',
  description TEXT COLLATE NOCASE DEFAULT 'UA', bandwidth TEXT COLLATE NOCASE DEFAULT 'Not Set',
  encap_short TEXT COLLATE NOCASE DEFAULT 'UA', keepalive TEXT COLLATE NOCASE DEFAULT 'UA',
  cdp_state TEXT COLLATE NOCASE DEFAULT 'enabled', clock_rate TEXT COLLATE NOCASE DEFAULT 'UA',
  lmi_type TEXT COLLATE NOCASE DEFAULT 'UA', d_group_num TEXT COLLATE NOCASE DEFAULT 'UA',
  d_string TEXT COLLATE NOCASE DEFAULT 'UA', dailer_dest_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  frame_type TEXT COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE IPV_Info (int_index INT DEFAULT 0, int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_fulladd TEXT COLLATE NOCASE DEFAULT 'UA', ip_entadd TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA', interface_id TEXT COLLATE NOCASE DEFAULT 'UA',
  link_localaddr TEXT COLLATE NOCASE DEFAULT 'UA', ipv6_enable BOOLEAN NOT NULL DEFAULT 0,
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA', next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
-- dhcp_info_tbl: 1 address range, 2 mask, 3 DNS, 4 default gateway, 5 domain name, 12 ref.
CREATE TABLE dhcp_info_tbl (pool_name TEXT COLLATE NOCASE DEFAULT 'UA', ip_add_range TEXT COLLATE NOCASE DEFAULT 'UA',
  mask_add TEXT COLLATE NOCASE DEFAULT 'UA', dns_serv_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  default_gate_addr TEXT COLLATE NOCASE DEFAULT 'UA', domain_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_type TEXT COLLATE NOCASE DEFAULT 'UA', lease TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA', next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA', ip_add TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0, mac_addr TEXT COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE stp_info (devnum INT, devname TEXT COLLATE NOCASE, sp_mode TEXT COLLATE NOCASE DEFAULT 'UA',
  sp_endis BOOLEAN NOT NULL DEFAULT 0, switch_priority INT DEFAULT 32768, port_priority INT DEFAULT 128,
  hello_time INT DEFAULT 2, forward_time INT DEFAULT 15, max_age INT DEFAULT 20,
  root_switch BOOLEAN NOT NULL DEFAULT 0, uplink_fast BOOLEAN NOT NULL DEFAULT 0,
  backbone_fast BOOLEAN NOT NULL DEFAULT 0, port_fast BOOLEAN NOT NULL DEFAULT 0,
  vlan_cost INT, vlan_portpriority INT, diameter INT);
CREATE TABLE stp_portinfo (devnum INT, devname TEXT COLLATE NOCASE, ports TEXT COLLATE NOCASE,
  port_priority INT, port_cost INT);
CREATE TABLE ARP (int_name TEXT COLLATE NOCASE, ip_addr TEXT COLLATE NOCASE, mac_addr TEXT COLLATE NOCASE, ref INT);
CREATE TABLE eth_iplist (master_ip TEXT COLLATE NOCASE, sub_ip TEXT COLLATE NOCASE);
CREATE TABLE sw_riplist (sub_dev TEXT COLLATE NOCASE, mast_ip TEXT COLLATE NOCASE, mast_int TEXT COLLATE NOCASE,
  mast_dev TEXT COLLATE NOCASE);
CREATE TABLE switch_macaddr (dev_name TEXT COLLATE NOCASE, mac_addr TEXT COLLATE NOCASE);
CREATE TABLE devicenames (dev_name TEXT COLLATE NOCASE, x INT, y INT);
CREATE TABLE dev_conntype (dev_name TEXT COLLATE NOCASE, int_type TEXT COLLATE NOCASE, conn_type TEXT COLLATE NOCASE);

-- Emptied at every start; filled by device commands.
CREATE TABLE vlan_info (vlan_num INT, vlan_name TEXT COLLATE NOCASE, ref_dev INT);
CREATE TABLE mac_addr (vla_num INT, mac_addr TEXT COLLATE NOCASE, type TEXT COLLATE NOCASE, ports TEXT COLLATE NOCASE);
CREATE TABLE port_security (port TEXT COLLATE NOCASE, mac_addr TEXT COLLATE NOCASE);
CREATE TABLE IPV6_OSPF_Info (int_name TEXT COLLATE NOCASE, int_area_num INT DEFAULT 0, proc_id INT DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT 'UA', ref INT);
CREATE TABLE IPV6_rip_info (int_name TEXT COLLATE NOCASE, rip_name TEXT COLLATE NOCASE, ref INT);
CREATE TABLE IPV6_riprouter_info (maximum_path INT, update_timer INT, time_outs INT, hold_down INT, garbage_collection INT,
  rip_name TEXT COLLATE NOCASE, ref INT);
CREATE TABLE IPV6_eigrp_info (int_name TEXT COLLATE NOCASE, eigrp_num INT DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT 'UA', shut_down BOOLEAN NOT NULL DEFAULT 0, ref INT);
CREATE TABLE redist_tbl (statictorip BOOLEAN NOT NULL DEFAULT 0, eigrptorip BOOLEAN NOT NULL DEFAULT 0,
  ospftorip BOOLEAN NOT NULL DEFAULT 0, statictoeigrp BOOLEAN NOT NULL DEFAULT 0, riptoeigrp BOOLEAN NOT NULL DEFAULT 0,
  ospftoeigrp BOOLEAN NOT NULL DEFAULT 0, statictoospf BOOLEAN NOT NULL DEFAULT 0, riptoospf BOOLEAN NOT NULL DEFAULT 0,
  eigrptoospf BOOLEAN NOT NULL DEFAULT 0, nw_protocol TEXT COLLATE NOCASE, ref INT);
CREATE TABLE MPLS_prot_det (dev_num INT, interface_name TEXT COLLATE NOCASE, mplsen BOOLEAN NOT NULL DEFAULT 0,
  mpls_protocol TEXT COLLATE NOCASE);
CREATE TABLE eigrp_asnum (dev_no INT, As_Num INT);
CREATE TABLE access_list (accesslist_num INT, ip TEXT COLLATE NOCASE, wildcard_mask TEXT COLLATE NOCASE,
  deny BOOLEAN NOT NULL DEFAULT 0, ref_devce INT);
CREATE TABLE Ext_Aclist (acl_num INT, acl_pmt BOOLEAN NOT NULL DEFAULT 0, acl_deny BOOLEAN NOT NULL DEFAULT 0,
  prot_type TEXT COLLATE NOCASE DEFAULT 'UA', saddr TEXT COLLATE NOCASE DEFAULT 'UA', swcmask TEXT COLLATE NOCASE DEFAULT 'UA',
  protno TEXT COLLATE NOCASE DEFAULT 'UA', rno TEXT COLLATE NOCASE DEFAULT 'UA', daddr TEXT COLLATE NOCASE DEFAULT 'UA',
  dwcmask TEXT COLLATE NOCASE DEFAULT 'UA', doptr TEXT COLLATE NOCASE DEFAULT 'UA', dportno TEXT COLLATE NOCASE DEFAULT 'UA',
  ref_device INT);
CREATE TABLE Namd_Aclist (acl_name TEXT COLLATE NOCASE, in_acl_name TEXT COLLATE NOCASE DEFAULT 'UA',
  out_acl_name TEXT COLLATE NOCASE DEFAULT 'UA', intname TEXT COLLATE NOCASE DEFAULT 'UA', ref_dev INT);
CREATE TABLE Namd_Aclist_Det (acl_pmt BOOLEAN NOT NULL DEFAULT 0, acl_deny BOOLEAN NOT NULL DEFAULT 0,
  prot_type TEXT COLLATE NOCASE DEFAULT 'UA', saddr TEXT COLLATE NOCASE DEFAULT 'UA', swcmask TEXT COLLATE NOCASE DEFAULT 'UA',
  protno TEXT COLLATE NOCASE DEFAULT 'UA', rno TEXT COLLATE NOCASE DEFAULT 'UA', daddr TEXT COLLATE NOCASE DEFAULT 'UA',
  dwcmask TEXT COLLATE NOCASE DEFAULT 'UA', doptr TEXT COLLATE NOCASE DEFAULT 'UA', dportno TEXT COLLATE NOCASE DEFAULT 'UA',
  ref_dev INT);
CREATE TABLE staticroutedet (dest_ipadd TEXT COLLATE NOCASE, dest_mask TEXT COLLATE NOCASE,
  nexthop_ipadd TEXT COLLATE NOCASE, refdev INT);
CREATE TABLE nat_pool (pool_name TEXT COLLATE NOCASE, beg_in_global TEXT COLLATE NOCASE DEFAULT 'UA',
  glob_port TEXT COLLATE NOCASE DEFAULT 'UA', end_in_global TEXT COLLATE NOCASE DEFAULT 'UA', accesslist_num INT DEFAULT 0,
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA', dev_ref INT);
CREATE TABLE rout_map_tbl (routmap_name TEXT COLLATE NOCASE, nexthop_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA', acclist_num TEXT COLLATE NOCASE DEFAULT 'UA', metric TEXT COLLATE NOCASE DEFAULT 'UA',
  intname_set TEXT COLLATE NOCASE DEFAULT 'UA', nexthop_ipaddset TEXT COLLATE NOCASE DEFAULT 'UA',
  metric_set TEXT COLLATE NOCASE DEFAULT 'UA', weight_set TEXT COLLATE NOCASE DEFAULT 'UA',
  localpref_set TEXT COLLATE NOCASE DEFAULT 'UA', ref INT, permit BOOLEAN NOT NULL DEFAULT 0, seq_num INT);
CREATE TABLE bgp_negtbl (neg_ip TEXT COLLATE NOCASE DEFAULT 'UA', neg_pass TEXT COLLATE NOCASE DEFAULT 'UA',
  neg_asnum INT DEFAULT 0, neg_conn BOOLEAN NOT NULL DEFAULT 0, weight INT DEFAULT 0,
  peer_grpname TEXT COLLATE NOCASE DEFAULT 'UA', shutdown BOOLEAN NOT NULL DEFAULT 0, ref INT);
-- aaaservtbl: 0 dev_no, 1 aaa new-model, 2-7 text (may be empty), 8 privilege level. The columns from
-- servgroup on hold the quiz answers of the AAA server group dialogs: a group row, or a server row (servip set).
CREATE TABLE aaaservtbl (dev_no INT, aaanewmodel BOOLEAN NOT NULL DEFAULT 0, aaaauthen TEXT COLLATE NOCASE,
  aaaauthor TEXT COLLATE NOCASE, tacacshost TEXT COLLATE NOCASE, tacacskey TEXT COLLATE NOCASE,
  user_name TEXT COLLATE NOCASE, user_pass TEXT COLLATE NOCASE, previlege INT,
  httpserv BOOLEAN NOT NULL DEFAULT 0, httpsecserv BOOLEAN NOT NULL DEFAULT 0, httpauthen BOOLEAN NOT NULL DEFAULT 0,
  telnetinput BOOLEAN NOT NULL DEFAULT 0, telnetinputssh BOOLEAN NOT NULL DEFAULT 0,
  servgroup TEXT COLLATE NOCASE, protocol TEXT COLLATE NOCASE, accmode TEXT COLLATE NOCASE, reactmode TEXT COLLATE NOCASE,
  deadtime INT, maxfailatt INT, servip TEXT COLLATE NOCASE, intname TEXT COLLATE NOCASE, timeout TEXT COLLATE NOCASE,
  qid INT, userstatus BOOLEAN NOT NULL DEFAULT 0, AnsCor BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE ntpservtbl (dev_no INT);
-- pcipv4prop: read by position 1-7 and 9, and by hostname, interfacetype and defgateway.
CREATE TABLE pcipv4prop (hostname TEXT COLLATE NOCASE, dnssuffix TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddress TEXT COLLATE NOCASE DEFAULT 'UA', subnetmask TEXT COLLATE NOCASE DEFAULT 'UA',
  defgateway TEXT COLLATE NOCASE DEFAULT 'UA', dhcpserver TEXT COLLATE NOCASE DEFAULT 'UA',
  dns TEXT COLLATE NOCASE DEFAULT 'UA', dhcpenabled BOOLEAN NOT NULL DEFAULT 0,
  interfacetype TEXT COLLATE NOCASE DEFAULT 'UA', macaddress TEXT COLLATE NOCASE DEFAULT 'UA');

-- Quiz answers: a user row has userstatus = yes and AnsCor = no, keyed by the question id.
CREATE TABLE Add_Addresspools (poolname TEXT COLLATE NOCASE, staddress TEXT COLLATE NOCASE,
  endaddress TEXT COLLATE NOCASE, subnetmask TEXT COLLATE NOCASE, qid INT,
  userstatus BOOLEAN NOT NULL DEFAULT 0, AnsCor BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE sitetositevpnconf (peeripaddress TEXT COLLATE NOCASE, vpnaccinterface TEXT COLLATE NOCASE,
  localnetwork TEXT COLLATE NOCASE, remotenetwork TEXT COLLATE NOCASE, natexempt BOOLEAN NOT NULL DEFAULT 0,
  qid INT, userstatus BOOLEAN NOT NULL DEFAULT 0, AnsCor BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE group_policy (gpname TEXT COLLATE NOCASE, gptype TEXT COLLATE NOCASE,
  tunnelprot TEXT COLLATE NOCASE, dnsservers TEXT COLLATE NOCASE, winsservers TEXT COLLATE NOCASE,
  domainname TEXT COLLATE NOCASE, qid INT, userstatus BOOLEAN NOT NULL DEFAULT 0,
  AnsCor BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE Accprofile (profilename TEXT COLLATE NOCASE, authmethod TEXT COLLATE NOCASE,
  servergroup TEXT COLLATE NOCASE, alias TEXT COLLATE NOCASE, sslvpn BOOLEAN NOT NULL DEFAULT 0,
  grouppolicy TEXT COLLATE NOCASE, uselocal BOOLEAN NOT NULL DEFAULT 0, dnsgroup TEXT COLLATE NOCASE,
  dnsservers TEXT COLLATE NOCASE, domainname TEXT COLLATE NOCASE, dhcpservers TEXT COLLATE NOCASE,
  dhcpmode TEXT COLLATE NOCASE, addrpools TEXT COLLATE NOCASE, ipsec BOOLEAN NOT NULL DEFAULT 0,
  winsservers TEXT COLLATE NOCASE, proftype TEXT COLLATE NOCASE, qid INT,
  userstatus BOOLEAN NOT NULL DEFAULT 0, AnsCor BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE clientprofile (profname TEXT COLLATE NOCASE, profusage TEXT COLLATE NOCASE,
  gpname TEXT COLLATE NOCASE, proflocation TEXT COLLATE NOCASE, qid INT,
  userstatus BOOLEAN NOT NULL DEFAULT 0, AnsCor BOOLEAN NOT NULL DEFAULT 0);

-- The host quiz program's questions. ccnasec_sim1ques is read by position: column 4 names the
-- correct-answer picture in the files folder. tblhtmlfilepath holds the flash card page the user saved.
CREATE TABLE ccnasec_sim1ques (qid INT, question TEXT COLLATE NOCASE, lab TEXT COLLATE NOCASE,
  answer TEXT COLLATE NOCASE, picture TEXT COLLATE NOCASE);
INSERT INTO ccnasec_sim1ques (qid, picture) VALUES (1, 'corans1.png');
CREATE TABLE Questions (QId INT, Expln TEXT COLLATE NOCASE);
INSERT INTO Questions VALUES (1, 'Explanation of question 1: the answer and why it is correct.');
CREATE TABLE tblhtmlfilepath (id INTEGER PRIMARY KEY, Qid INT, expln TEXT COLLATE NOCASE);
