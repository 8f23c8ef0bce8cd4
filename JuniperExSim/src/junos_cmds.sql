-- junos_cmds.sql: the simulator's database. The Jet stand-in (stubs/JetOleDb) creates junos_cmds.mdb from it.
-- Tables: _temp is the candidate configuration, _pmt the committed one, _roll the one before; _def the defaults.
CREATE TABLE interface_details_temp (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', next_dev VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_group VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_protocol VARCHAR COLLATE NOCASE DEFAULT 'd', dev_num INT DEFAULT 0);
CREATE TABLE interface_details_pmt (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', next_dev VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_group VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_protocol VARCHAR COLLATE NOCASE DEFAULT 'd', dev_num INT DEFAULT 0);
CREATE TABLE interface_details_roll (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', next_dev VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_group VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_protocol VARCHAR COLLATE NOCASE DEFAULT 'd', dev_num INT DEFAULT 0);
CREATE TABLE interface_details_def (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', next_dev VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', next_interface_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_group VARCHAR COLLATE NOCASE DEFAULT 'UA', interface_protocol VARCHAR COLLATE NOCASE DEFAULT 'd', dev_num INT DEFAULT 0);
CREATE TABLE static_routes_temp (dest_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', dest_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', nexthop_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', preference INT DEFAULT 0, metric INT DEFAULT 0, route_active BIT DEFAULT False, dev_num INT DEFAULT 0);
CREATE TABLE static_routes_pmt (dest_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', dest_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', nexthop_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', preference INT DEFAULT 0, metric INT DEFAULT 0, route_active BIT DEFAULT False, dev_num INT DEFAULT 0);
CREATE TABLE static_routes_roll (dest_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', dest_mask VARCHAR COLLATE NOCASE DEFAULT 'UA', nexthop_ip VARCHAR COLLATE NOCASE DEFAULT 'UA', preference INT DEFAULT 0, metric INT DEFAULT 0, route_active BIT DEFAULT False, dev_num INT DEFAULT 0);
CREATE TABLE from_matchconditions_temp (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, prefix_list VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE from_matchconditions_pmt (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, prefix_list VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE from_matchconditions_roll (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, prefix_list VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE to_matchconditions_temp (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE to_matchconditions_pmt (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE to_matchconditions_roll (match_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', protocol VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE then_actions_temp (actions_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', flowcontrol_action VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE then_actions_pmt (actions_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', flowcontrol_action VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE then_actions_roll (actions_index INT DEFAULT 0, policy_name VARCHAR COLLATE NOCASE DEFAULT 'UA', term_name VARCHAR COLLATE NOCASE DEFAULT 'UA', flowcontrol_action VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE gropus_temp (groups_index INT DEFAULT 0, group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', export_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE gropus_pmt (groups_index INT DEFAULT 0, group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', export_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE gropus_roll (groups_index INT DEFAULT 0, group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', export_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE neighbors_temp (neigh_index INT DEFAULT 0, neighbor_name VARCHAR COLLATE NOCASE DEFAULT 'UA', import_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE neighbors_pmt (neigh_index INT DEFAULT 0, neighbor_name VARCHAR COLLATE NOCASE DEFAULT 'UA', import_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE neighbors_roll (neigh_index INT DEFAULT 0, neighbor_name VARCHAR COLLATE NOCASE DEFAULT 'UA', import_policy VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE area_temp (area_index INT DEFAULT 0, area_num INT DEFAULT 0, dev_num INT DEFAULT 0, area_type VARCHAR COLLATE NOCASE DEFAULT 'D', con_to_backbone BIT DEFAULT False);
CREATE TABLE area_pmt (area_index INT DEFAULT 0, area_num INT DEFAULT 0, dev_num INT DEFAULT 0, area_type VARCHAR COLLATE NOCASE DEFAULT 'D', con_to_backbone BIT DEFAULT False);
CREATE TABLE area_roll (area_index INT DEFAULT 0, area_num INT DEFAULT 0, dev_num INT DEFAULT 0, area_type VARCHAR COLLATE NOCASE DEFAULT 'D', con_to_backbone BIT DEFAULT False);
CREATE TABLE ospf_interfaces_temp (ospf_index INT DEFAULT 0, interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE ospf_interfaces_pmt (ospf_index INT DEFAULT 0, interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE ospf_interfaces_roll (ospf_index INT DEFAULT 0, interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE ospf_neighbors_temp (ospf_index INT DEFAULT 0, neighbor VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE ospf_neighbors_pmt (ospf_index INT DEFAULT 0, neighbor VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE ospf_neighbors_roll (ospf_index INT DEFAULT 0, neighbor VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE vlan_details_temp (vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', primary_vlanname VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_range VARCHAR COLLATE NOCASE DEFAULT 'UA', description VARCHAR COLLATE NOCASE DEFAULT 'UA', mac_table_aging VARCHAR COLLATE NOCASE DEFAULT 'UA', l3interface VARCHAR COLLATE NOCASE DEFAULT 'UA', logical_interface_number INT DEFAULT 0, address VARCHAR COLLATE NOCASE DEFAULT 'UA', port_mode VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0, l3_interface VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE vlan_details_pmt (vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', primary_vlanname VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_range VARCHAR COLLATE NOCASE DEFAULT 'UA', description VARCHAR COLLATE NOCASE DEFAULT 'UA', mac_table_aging VARCHAR COLLATE NOCASE DEFAULT 'UA', l3interface VARCHAR COLLATE NOCASE DEFAULT 'UA', logical_interface_number INT DEFAULT 0, address VARCHAR COLLATE NOCASE DEFAULT 'UA', port_mode VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0, l3_interface VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE vlan_details_roll (vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', primary_vlanname VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_range VARCHAR COLLATE NOCASE DEFAULT 'UA', description VARCHAR COLLATE NOCASE DEFAULT 'UA', mac_table_aging VARCHAR COLLATE NOCASE DEFAULT 'UA', l3interface VARCHAR COLLATE NOCASE DEFAULT 'UA', logical_interface_number INT DEFAULT 0, address VARCHAR COLLATE NOCASE DEFAULT 'UA', port_mode VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0, l3_interface VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE vlan_interfacedet_temp (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0);
CREATE TABLE vlan_interfacedet_pmt (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0);
CREATE TABLE vlan_interfacedet_roll (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_ref INT DEFAULT 0);
CREATE TABLE poe_details_temp (poe_guardband INT DEFAULT 0, poe_management VARCHAR COLLATE NOCASE DEFAULT 'class', dev_ref INT DEFAULT 0);
CREATE TABLE poe_details_pmt (poe_guardband INT DEFAULT 0, poe_management VARCHAR COLLATE NOCASE DEFAULT 'class', dev_ref INT DEFAULT 0);
CREATE TABLE poe_details_roll (poe_guardband INT DEFAULT 0, poe_management VARCHAR COLLATE NOCASE DEFAULT 'class', dev_ref INT DEFAULT 0);
CREATE TABLE poe_intdetails_temp (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, max_power DECIMAL DEFAULT 0, priority VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE poe_intdetails_pmt (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, max_power DECIMAL DEFAULT 0, priority VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE poe_intdetails_roll (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT True, max_power DECIMAL DEFAULT 0, priority VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE BGP_details_temp (as_number INT DEFAULT 0, router_id VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE BGP_details_pmt (as_number INT DEFAULT 0, router_id VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE BGP_details_roll (as_number INT DEFAULT 0, router_id VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0);
CREATE TABLE BGP_negdetails_temp (group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', type_name VARCHAR COLLATE NOCASE DEFAULT 'UA', peer_as INT DEFAULT 0, peer_address VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, neg_spare INT DEFAULT 0, hold_time INT DEFAULT 0);
CREATE TABLE BGP_negdetails_pmt (group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', type_name VARCHAR COLLATE NOCASE DEFAULT 'UA', peer_as INT DEFAULT 0, peer_address VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, neg_spare INT DEFAULT 0, hold_time INT DEFAULT 0);
CREATE TABLE BGP_negdetails_roll (group_name VARCHAR COLLATE NOCASE DEFAULT 'UA', type_name VARCHAR COLLATE NOCASE DEFAULT 'UA', peer_as INT DEFAULT 0, peer_address VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, neg_spare INT DEFAULT 0, hold_time INT DEFAULT 0);
CREATE TABLE MPLS_det_temp (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, family BIT DEFAULT False, protocolmpls BIT DEFAULT False, protocolldp BIT DEFAULT False);
CREATE TABLE MPLS_det_pmt (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, family BIT DEFAULT False, protocolmpls BIT DEFAULT False, protocolldp BIT DEFAULT False);
CREATE TABLE MPLS_det_roll (interface_name VARCHAR COLLATE NOCASE DEFAULT 'UA', dev_num INT DEFAULT 0, family BIT DEFAULT False, protocolmpls BIT DEFAULT False, protocolldp BIT DEFAULT False);
CREATE TABLE interface_holdtime_temp (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', up_holdtime INT DEFAULT 0, down_holdtime INT DEFAULT 0, dev_num INT DEFAULT 0);
CREATE TABLE interface_holdtime_pmt (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', up_holdtime INT DEFAULT 0, down_holdtime INT DEFAULT 0, dev_num INT DEFAULT 0);
CREATE TABLE interface_holdtime_roll (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', up_holdtime INT DEFAULT 0, down_holdtime INT DEFAULT 0, dev_num INT DEFAULT 0);
CREATE TABLE stp_details_temp (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0, bridge_priority INT DEFAULT 0, root_switch BIT DEFAULT False, stp_status BIT DEFAULT False);
CREATE TABLE stp_details_pmt (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0, bridge_priority INT DEFAULT 0, root_switch BIT DEFAULT False, stp_status BIT DEFAULT False);
CREATE TABLE stp_details_roll (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0, bridge_priority INT DEFAULT 0, root_switch BIT DEFAULT False, stp_status BIT DEFAULT False);
CREATE TABLE stp_interfacedet_temp (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport BIT DEFAULT False, port_priority INT DEFAULT 0, dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE stp_interfacedet_pmt (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport BIT DEFAULT False, port_priority INT DEFAULT 0, dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE stp_interfacedet_roll (int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport BIT DEFAULT False, port_priority INT DEFAULT 0, dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE vstp_details_temp (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', bridge_priority INT DEFAULT 0, hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0);
CREATE TABLE vstp_details_pmt (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', bridge_priority INT DEFAULT 0, hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0);
CREATE TABLE vstp_details_roll (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', bridge_priority INT DEFAULT 0, hello_time INT DEFAULT 0, forward_delay INT DEFAULT 0, max_age INT DEFAULT 0);
CREATE TABLE vstp_interfacedet_temp (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', block VARCHAR COLLATE NOCASE DEFAULT 'UA', log VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT False, cost INT DEFAULT 0, edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport VARCHAR COLLATE NOCASE DEFAULT 'UA', port_priority INT DEFAULT 0);
CREATE TABLE vstp_interfacedet_pmt (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', block VARCHAR COLLATE NOCASE DEFAULT 'UA', log VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT False, cost INT DEFAULT 0, edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport VARCHAR COLLATE NOCASE DEFAULT 'UA', port_priority INT DEFAULT 0);
CREATE TABLE vstp_interfacedet_roll (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', vlan_id INT DEFAULT 0, vlan_name VARCHAR COLLATE NOCASE DEFAULT 'UA', int_name VARCHAR COLLATE NOCASE DEFAULT 'UA', block VARCHAR COLLATE NOCASE DEFAULT 'UA', log VARCHAR COLLATE NOCASE DEFAULT 'UA', int_status BIT DEFAULT False, cost INT DEFAULT 0, edge VARCHAR COLLATE NOCASE DEFAULT 'UA', mode VARCHAR COLLATE NOCASE DEFAULT 'UA', norootport VARCHAR COLLATE NOCASE DEFAULT 'UA', port_priority INT DEFAULT 0);
CREATE TABLE dev_names (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE dev_names_def (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE Device (Dev_Index INT DEFAULT 0, Dev_Cat VARCHAR COLLATE NOCASE DEFAULT 'UA', Device_Name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE Device_def (Dev_Index INT DEFAULT 0, Dev_Cat VARCHAR COLLATE NOCASE DEFAULT 'UA', Device_Name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE devmodel_info (devmodel_id INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', devmodel_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE hostnames (dev_num INT DEFAULT 0, dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', host_name VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE userlogin_info (user_name VARCHAR COLLATE NOCASE DEFAULT 'UA', time_info VARCHAR COLLATE NOCASE DEFAULT 'UA', tty_from VARCHAR COLLATE NOCASE DEFAULT 'UA', ref INT DEFAULT 0);
CREATE TABLE netdgm_devcoord (CtlName VARCHAR COLLATE NOCASE DEFAULT 'UA', CtlType VARCHAR COLLATE NOCASE DEFAULT 'UA', CtlLeft INT DEFAULT 0, CtlTop INT DEFAULT 0, CtlWidth INT DEFAULT 0, CtlHeight INT DEFAULT 0, DevName VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE switch_macaddr (dev_name VARCHAR COLLATE NOCASE DEFAULT 'UA', mac_addr VARCHAR COLLATE NOCASE DEFAULT 'UA');
CREATE TABLE tempstp (rootswitch BIT DEFAULT False, devname VARCHAR COLLATE NOCASE DEFAULT 'UA', ports VARCHAR COLLATE NOCASE DEFAULT 'UA', rootport BIT DEFAULT False, desport BIT DEFAULT False);
CREATE TABLE tempvstp (rootswitch BIT DEFAULT False, devname VARCHAR COLLATE NOCASE DEFAULT 'UA', ports VARCHAR COLLATE NOCASE DEFAULT 'UA', rootport BIT DEFAULT False, desport BIT DEFAULT False, vlannum INT DEFAULT 0);

-- Default devices (dev_names_def row 0 starts the session), their models, cabling and MAC addresses.
INSERT INTO dev_names_def VALUES (1, 'R1');
INSERT INTO dev_names_def VALUES (2, 'SW1');
INSERT INTO dev_names_def VALUES (3, 'R2');
INSERT INTO Device_def VALUES (1, 'J2350', 'R1');
INSERT INTO Device_def VALUES (2, 'EX3200-24T', 'SW1');
INSERT INTO Device_def VALUES (1, 'J4350', 'R2');
INSERT INTO switch_macaddr VALUES ('R1', '00:1f:12:00:00:01');
INSERT INTO switch_macaddr VALUES ('SW1', '00:1f:12:00:00:02');
INSERT INTO switch_macaddr VALUES ('R2', '00:1f:12:00:00:03');
INSERT INTO interface_details_def VALUES ('ge-0/0/0', 'UA', True, 'UA', 'SW1', 'ge-0/0/0', 'UA', 'UA', 'UA', 'd', 1);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', 'UA', True, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 1);
INSERT INTO interface_details_def VALUES ('lo0', 'UA', True, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 1);
INSERT INTO interface_details_def VALUES ('ge-0/0/0', 'UA', True, 'UA', 'R1', 'ge-0/0/0', 'UA', 'UA', 'UA', 'd', 2);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', 'UA', True, 'UA', 'R2', 'ge-0/0/1', 'UA', 'UA', 'UA', 'd', 2);
INSERT INTO interface_details_def VALUES ('ge-0/0/2', 'UA', True, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 2);
INSERT INTO interface_details_def VALUES ('ge-0/0/0', 'UA', True, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 3);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', 'UA', True, 'UA', 'SW1', 'ge-0/0/1', 'UA', 'UA', 'UA', 'd', 3);
INSERT INTO interface_details_def VALUES ('lo0', 'UA', True, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 3);

-- Command tree of junos_cmds.mdb (command-tree.md sections 1 and 3), generated from the
-- trees of section 3: depth-first cmd_index per table; ref = category (commands1) or the
-- parent row's cmd_index; commandmode = the tree's mode in every table; BIT as 1/0.
CREATE TABLE commands1 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands2 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands3 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands4 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands5 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands6 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands7 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands8 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands9 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE commands10 (
    cmd_index INT NOT NULL,
    ref INT NOT NULL,
    commandmode VARCHAR(2) COLLATE NOCASE,
    command VARCHAR(40) NOT NULL COLLATE NOCASE,
    nextlevel BIT,
    leaf_stmt BIT,
    nextcmd_same_hierarchy BIT,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE,
    routvar1 VARCHAR(50) COLLATE NOCASE,
    routvar2 VARCHAR(50) COLLATE NOCASE,
    routvar3 VARCHAR(50) COLLATE NOCASE,
    routvar4 VARCHAR(50) COLLATE NOCASE
);
CREATE TABLE configmode_cmds1 (
    cmd_index INT,
    command VARCHAR(14) NOT NULL COLLATE NOCASE,
    command_desc VARCHAR(255) NOT NULL DEFAULT '' COLLATE NOCASE
);
INSERT INTO commands1 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','show',1,1,1,'Show information about the system',NULL,NULL,NULL,NULL),
(2,1,'om','ping',1,1,1,'Ping remote target',NULL,NULL,NULL,NULL),
(3,1,'om','traceroute',1,1,1,'Trace route to remote host',NULL,NULL,NULL,NULL),
(4,1,'om','telnet',1,1,1,'Telnet to another host',NULL,NULL,NULL,NULL),
(5,1,'om','clear',1,1,1,'Clear information in the system',NULL,NULL,NULL,NULL),
(6,1,'om','configure',0,1,0,'Manipulate software configuration information',NULL,NULL,NULL,NULL),
(7,1,'om','quit',0,1,0,'Exit the management session',NULL,NULL,NULL,NULL),
(8,2,'om','show',1,1,1,'Show information about the system',NULL,NULL,NULL,NULL),
(9,2,'om','ping',1,1,1,'Ping remote target',NULL,NULL,NULL,NULL),
(10,2,'om','traceroute',1,1,1,'Trace route to remote host',NULL,NULL,NULL,NULL),
(11,2,'om','telnet',1,1,1,'Telnet to another host',NULL,NULL,NULL,NULL),
(12,2,'om','configure',0,1,0,'Manipulate software configuration information',NULL,NULL,NULL,NULL),
(13,2,'om','quit',0,1,0,'Exit the management session',NULL,NULL,NULL,NULL),
(14,3,'om','ping',1,1,1,'Ping remote target',NULL,NULL,NULL,NULL),
(15,3,'om','traceroute',1,1,1,'Trace route to remote host',NULL,NULL,NULL,NULL),
(16,3,'om','telnet',1,1,1,'Telnet to another host',NULL,NULL,NULL,NULL),
(17,3,'om','quit',0,1,0,'Exit the management session',NULL,NULL,NULL,NULL),
(18,1,'cm','interfaces',1,0,0,'Interface configuration',NULL,NULL,NULL,NULL),
(19,1,'cm','protocols',1,0,0,'Routing protocol configuration',NULL,NULL,NULL,NULL),
(20,1,'cm','routing-options',1,0,0,'Protocol-independent routing options',NULL,NULL,NULL,NULL),
(21,1,'cm','policy-options',1,0,0,'Routing policy option configuration',NULL,NULL,NULL,NULL),
(22,1,'cm','system',1,0,0,'System parameters',NULL,NULL,NULL,NULL),
(23,2,'cm','interfaces',1,0,0,'Interface configuration',NULL,NULL,NULL,NULL),
(24,2,'cm','protocols',1,0,0,'Routing protocol configuration',NULL,NULL,NULL,NULL),
(25,2,'cm','vlans',1,0,0,'VLAN configuration',NULL,NULL,NULL,NULL),
(26,2,'cm','poe',1,0,0,'Power over Ethernet options',NULL,NULL,NULL,NULL),
(27,2,'cm','system',1,0,0,'System parameters',NULL,NULL,NULL,NULL);
INSERT INTO commands2 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','cli',1,1,0,'Show CLI settings',NULL,NULL,NULL,NULL),
(2,1,'om','version',1,1,0,'Show software version',NULL,NULL,NULL,NULL),
(3,1,'om','system',1,1,1,'Show system information',NULL,NULL,NULL,NULL),
(4,1,'om','interfaces',1,1,1,'Show interface information',NULL,NULL,NULL,NULL),
(5,1,'om','chassis',1,1,1,'Show chassis information',NULL,NULL,NULL,NULL),
(6,1,'om','ospf',1,1,1,'Show OSPF information',NULL,NULL,NULL,NULL),
(7,1,'om','rip',1,1,1,'Show RIP information',NULL,NULL,NULL,NULL),
(8,1,'om','bgp',1,1,1,'Show BGP information',NULL,NULL,NULL,NULL),
(9,1,'om','routing-options',1,1,1,'Show routing options',NULL,NULL,NULL,NULL),
(10,1,'om','route',1,1,1,'Show routing table information',NULL,NULL,NULL,NULL),
(11,1,'om','mpls',1,1,1,'Show MPLS information',NULL,NULL,NULL,NULL),
(12,1,'om','ldp',1,1,1,'Show LDP information',NULL,NULL,NULL,NULL),
(13,1,'om','configuration',0,1,0,'Show current configuration',NULL,NULL,NULL,NULL),
(14,2,'om','mpls',1,1,1,'Ping MPLS LSP',NULL,NULL,NULL,NULL),
(15,2,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(16,3,'om','mpls',1,1,1,'Trace MPLS LSP',NULL,NULL,NULL,NULL),
(17,3,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(18,4,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(19,5,'om','bgp',1,1,1,'Clear BGP information',NULL,NULL,NULL,NULL),
(20,8,'om','cli',1,1,0,'Show CLI settings',NULL,NULL,NULL,NULL),
(21,8,'om','version',1,1,0,'Show software version',NULL,NULL,NULL,NULL),
(22,8,'om','system',1,1,1,'Show system information',NULL,NULL,NULL,NULL),
(23,8,'om','interfaces',1,1,1,'Show interface information',NULL,NULL,NULL,NULL),
(24,8,'om','vlans',0,1,0,'Show VLAN information',NULL,NULL,NULL,NULL),
(25,8,'om','ethernet-switching',1,1,1,'Show Ethernet switching information',NULL,NULL,NULL,NULL),
(26,8,'om','poe',1,1,1,'Show Power over Ethernet information',NULL,NULL,NULL,NULL),
(27,8,'om','spanning-tree',1,1,1,'Show spanning tree information',NULL,NULL,NULL,NULL),
(28,8,'om','configuration',0,1,0,'Show current configuration',NULL,NULL,NULL,NULL),
(29,9,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(30,10,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(31,11,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(32,14,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(33,15,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(34,16,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(35,18,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL),
(36,19,'cm','ospf',1,0,0,'OSPF configuration',NULL,NULL,NULL,NULL),
(37,19,'cm','rip',1,0,0,'RIP configuration',NULL,NULL,NULL,NULL),
(38,19,'cm','bgp',1,0,0,'BGP configuration',NULL,NULL,NULL,NULL),
(39,19,'cm','mpls',1,0,0,'MPLS configuration',NULL,NULL,NULL,NULL),
(40,19,'cm','ldp',1,0,0,'LDP configuration',NULL,NULL,NULL,NULL),
(41,20,'cm','static',1,0,0,'Static routes',NULL,NULL,NULL,NULL),
(42,20,'cm','router-id',1,1,0,'Router identifier',NULL,NULL,NULL,NULL),
(43,20,'cm','autonomous-system',1,1,0,'Autonomous system number',NULL,NULL,NULL,NULL),
(44,21,'cm','policy-statement',1,0,1,'Routing policy',NULL,NULL,NULL,NULL),
(45,22,'cm','host-name',1,1,0,'Hostname for this device',NULL,NULL,NULL,NULL),
(46,22,'cm','domain-name',1,1,0,'Domain name for this device',NULL,NULL,NULL,NULL),
(47,22,'cm','name-server',1,1,0,'DNS name server',NULL,NULL,NULL,NULL),
(48,22,'cm','root-authentication',1,0,0,'Authentication information for root login',NULL,NULL,NULL,NULL),
(49,23,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL),
(50,23,'cm','vlan',1,0,0,'VLAN interface',NULL,NULL,NULL,NULL),
(51,24,'cm','stp',1,0,0,'Spanning Tree options',NULL,NULL,NULL,NULL),
(52,24,'cm','vstp',1,0,0,'VLAN Spanning Tree options',NULL,NULL,NULL,NULL),
(53,25,'cm','<vlan-name>',1,0,0,'VLAN name',NULL,NULL,NULL,NULL),
(54,26,'cm','interface',1,0,1,'PoE interface',NULL,NULL,NULL,NULL),
(55,26,'cm','guard-band',1,1,0,'Power reserved',NULL,NULL,NULL,NULL),
(56,26,'cm','management',1,1,0,'PoE management mode',NULL,NULL,NULL,NULL),
(57,27,'cm','host-name',1,1,0,'Hostname for this device',NULL,NULL,NULL,NULL),
(58,27,'cm','domain-name',1,1,0,'Domain name for this device',NULL,NULL,NULL,NULL),
(59,27,'cm','name-server',1,1,0,'DNS name server',NULL,NULL,NULL,NULL),
(60,27,'cm','root-authentication',1,0,0,'Authentication information for root login',NULL,NULL,NULL,NULL);
INSERT INTO commands3 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','history',0,1,0,'Show CLI command history',NULL,NULL,NULL,NULL),
(2,2,'om','brief',0,1,0,'Show brief version',NULL,NULL,NULL,NULL),
(3,3,'om','users',0,1,0,'Show users logged in',NULL,NULL,NULL,NULL),
(4,4,'om','terse',0,1,0,'Show terse interface output',NULL,NULL,NULL,NULL),
(5,4,'om','brief',0,1,0,'Show brief interface output',NULL,NULL,NULL,NULL),
(6,4,'om','<interface-name>',0,1,0,'Interface name',NULL,NULL,NULL,NULL),
(7,5,'om','environment',0,1,0,'Show environment status',NULL,NULL,NULL,NULL),
(8,5,'om','hardware',0,1,0,'Show installed hardware',NULL,NULL,NULL,NULL),
(9,5,'om','pic',1,1,1,'Show PIC information',NULL,NULL,NULL,NULL),
(10,6,'om','interface',0,1,0,'Show OSPF interfaces',NULL,NULL,NULL,NULL),
(11,6,'om','neighbor',0,1,0,'Show OSPF neighbors',NULL,NULL,NULL,NULL),
(12,6,'om','database',0,1,0,'Show OSPF link-state database',NULL,NULL,NULL,NULL),
(13,7,'om','neighbor',0,1,0,'Show RIP neighbors',NULL,NULL,NULL,NULL),
(14,8,'om','group',0,1,0,'Show BGP groups',NULL,NULL,NULL,NULL),
(15,8,'om','summary',0,1,0,'Show BGP summary',NULL,NULL,NULL,NULL),
(16,8,'om','neighbor',0,1,0,'Show BGP neighbors',NULL,NULL,NULL,NULL),
(17,9,'om','static',1,1,1,'Static routes',NULL,NULL,NULL,NULL),
(18,10,'om','forwarding-table',0,1,0,'Show forwarding table',NULL,NULL,NULL,NULL),
(19,11,'om','interface',0,1,0,'Show MPLS interfaces',NULL,NULL,NULL,NULL),
(20,12,'om','neighbor',0,1,0,'Show LDP neighbors',NULL,NULL,NULL,NULL),
(21,14,'om','ip',1,1,1,'Ping LDP IPv4 prefix',NULL,NULL,NULL,NULL),
(22,16,'om','ip',1,1,1,'Trace LDP IPv4 prefix',NULL,NULL,NULL,NULL),
(23,19,'om','table',0,1,0,'Clear BGP routing table',NULL,NULL,NULL,NULL),
(24,19,'om','neighbor',0,1,0,'Clear BGP neighbors',NULL,NULL,NULL,NULL),
(25,20,'om','history',0,1,0,'Show CLI command history',NULL,NULL,NULL,NULL),
(26,21,'om','brief',0,1,0,'Show brief version',NULL,NULL,NULL,NULL),
(27,22,'om','users',0,1,0,'Show users logged in',NULL,NULL,NULL,NULL),
(28,23,'om','terse',0,1,0,'Show terse interface output',NULL,NULL,NULL,NULL),
(29,23,'om','brief',0,1,0,'Show brief interface output',NULL,NULL,NULL,NULL),
(30,23,'om','<interface-name>',0,1,0,'Interface name',NULL,NULL,NULL,NULL),
(31,25,'om','interfaces',0,1,0,'Show Ethernet switching interfaces',NULL,NULL,NULL,NULL),
(32,26,'om','interface',0,1,0,'Show PoE interfaces',NULL,NULL,NULL,NULL),
(33,27,'om','interface',1,1,0,'Show spanning tree interfaces',NULL,NULL,NULL,NULL),
(34,35,'cm','unit',1,0,1,'Logical interface',NULL,NULL,NULL,NULL),
(35,35,'cm','description',1,1,0,'Text description of interface',NULL,NULL,NULL,NULL),
(36,35,'cm','disable',0,1,0,'Disable this interface',NULL,NULL,NULL,NULL),
(37,35,'cm','speed',1,1,0,'Link speed',NULL,NULL,NULL,NULL),
(38,35,'cm','hold-time',1,1,0,'Hold time for link up and link down',NULL,NULL,NULL,NULL),
(39,35,'cm','link-mode',1,1,0,'Link duplex mode',NULL,NULL,NULL,NULL),
(40,35,'cm','encapsulation',1,1,0,'Physical link-layer encapsulation',NULL,NULL,NULL,NULL),
(41,35,'cm','serial-options',1,0,0,'Serial interface options',NULL,NULL,NULL,NULL),
(42,35,'cm','keepalives',1,0,0,'Keepalive options',NULL,NULL,NULL,NULL),
(43,36,'cm','area',1,0,1,'Configure an OSPF area',NULL,NULL,NULL,NULL),
(44,37,'cm','group',1,0,1,'Configure a RIP group',NULL,NULL,NULL,NULL),
(45,38,'cm','group',1,0,1,'Define a peer group',NULL,NULL,NULL,NULL),
(46,39,'cm','interface',1,0,1,'Enable MPLS on interface',NULL,NULL,NULL,NULL),
(47,40,'cm','interface',1,0,1,'Enable LDP on interface',NULL,NULL,NULL,NULL),
(48,41,'cm','route',1,0,1,'Static route',NULL,NULL,NULL,NULL),
(49,42,'cm','<local_router-id>',0,1,0,'Router ID of this router',NULL,NULL,NULL,NULL),
(50,43,'cm','<Aut_Sysnum>',0,1,0,'AS number',NULL,NULL,NULL,NULL),
(51,44,'cm','<policy-name>',1,0,0,'Policy name',NULL,NULL,NULL,NULL),
(52,45,'cm','<host-name>',0,1,0,'Host name','hostname',NULL,NULL,NULL),
(53,46,'cm','<domain-name>',0,1,0,'Domain name','domain-name',NULL,NULL,NULL),
(54,47,'cm','<name-server-address>',0,1,0,'Name server IPv4 address','name-server',NULL,NULL,NULL),
(55,48,'cm','encrypted-password',1,1,0,'Encrypted password string',NULL,NULL,NULL,NULL),
(56,49,'cm','unit',1,0,1,'Logical interface',NULL,NULL,NULL,NULL),
(57,49,'cm','description',1,1,0,'Text description of interface',NULL,NULL,NULL,NULL),
(58,49,'cm','disable',0,1,0,'Disable this interface',NULL,NULL,NULL,NULL),
(59,49,'cm','speed',1,1,0,'Link speed',NULL,NULL,NULL,NULL),
(60,49,'cm','hold-time',1,1,0,'Hold time for link up and link down',NULL,NULL,NULL,NULL),
(61,49,'cm','link-mode',1,1,0,'Link duplex mode',NULL,NULL,NULL,NULL),
(62,50,'cm','unit',1,0,1,'Logical interface',NULL,NULL,NULL,NULL),
(63,51,'cm','bridge-priority',1,1,0,'Priority of the bridge',NULL,NULL,NULL,NULL),
(64,51,'cm','forward-delay',1,1,0,'Time spent in listening or learning state',NULL,NULL,NULL,NULL),
(65,51,'cm','hello-time',1,1,0,'Time interval between hello BPDUs',NULL,NULL,NULL,NULL),
(66,51,'cm','max-age',1,1,0,'Maximum age of received BPDUs',NULL,NULL,NULL,NULL),
(67,51,'cm','disable',0,1,0,'Disable STP',NULL,NULL,NULL,NULL),
(68,51,'cm','interface',1,0,1,'Interface options',NULL,NULL,NULL,NULL),
(69,52,'cm','vlan',1,0,1,'VLAN',NULL,NULL,NULL,NULL),
(70,53,'cm','vlan-id',1,1,0,'802.1Q tag',NULL,NULL,NULL,NULL),
(71,53,'cm','description',1,1,0,'Text description of VLAN',NULL,NULL,NULL,NULL),
(72,53,'cm','l3-interface',1,1,0,'Layer 3 interface for this VLAN',NULL,NULL,NULL,NULL),
(73,53,'cm','mac-table-aging-time',1,1,0,'MAC address table aging time',NULL,NULL,NULL,NULL),
(74,53,'cm','primary-vlan',1,1,0,'Primary VLAN',NULL,NULL,NULL,NULL),
(75,53,'cm','vlan-range',1,1,0,'Range of VLAN ids',NULL,NULL,NULL,NULL),
(76,54,'cm','all',1,0,0,'All PoE interfaces',NULL,NULL,NULL,NULL),
(77,54,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL),
(78,55,'cm','<watts>',0,1,0,'Watts',NULL,NULL,NULL,NULL),
(79,56,'cm','<management>',0,1,0,'static',NULL,NULL,NULL,NULL),
(80,57,'cm','<host-name>',0,1,0,'Host name','hostname',NULL,NULL,NULL),
(81,58,'cm','<domain-name>',0,1,0,'Domain name','domain-name',NULL,NULL,NULL),
(82,59,'cm','<name-server-address>',0,1,0,'Name server IPv4 address','name-server',NULL,NULL,NULL),
(83,60,'cm','encrypted-password',1,1,0,'Encrypted password string',NULL,NULL,NULL,NULL);
INSERT INTO commands4 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,9,'om','pic-slot',1,1,1,'PIC slot',NULL,NULL,NULL,NULL),
(2,17,'om','route',0,1,0,'Show static routes',NULL,NULL,NULL,NULL),
(3,21,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(4,22,'om','<host>',0,1,0,'IP address or host name of remote system',NULL,NULL,NULL,NULL),
(5,33,'om','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(6,33,'om','brief',0,1,0,'Brief output',NULL,NULL,NULL,NULL),
(7,33,'om','detail',0,1,0,'Detailed output',NULL,NULL,NULL,NULL),
(8,33,'om','vlan-id',1,1,1,'VLAN identifier',NULL,NULL,NULL,NULL),
(9,33,'om','<interface-name>',0,1,0,'Interface name',NULL,NULL,NULL,NULL),
(10,34,'cm','<logical_unit_number>',1,0,0,'Logical unit number',NULL,NULL,NULL,NULL),
(11,35,'cm','<text>',0,1,0,'Description text','description',NULL,NULL,NULL),
(12,37,'cm','<speed>',0,1,0,'Link speed','speed',NULL,NULL,NULL),
(13,38,'cm','up',1,1,0,'Link up hold time',NULL,NULL,NULL,NULL),
(14,39,'cm','<link_mode>',0,1,0,'Link mode','link-mode',NULL,NULL,NULL),
(15,40,'cm','<type>',0,1,0,'Encapsulation type','encapsulation',NULL,NULL,NULL),
(16,41,'cm','clock-rate',1,1,0,'Clock rate',NULL,NULL,NULL,NULL),
(17,42,'cm','interval',1,1,0,'Keepalive interval',NULL,NULL,NULL,NULL),
(18,42,'cm','down-count',1,1,0,'Keepalives missed before link down',NULL,NULL,NULL,NULL),
(19,42,'cm','up-count',1,1,0,'Keepalives received before link up',NULL,NULL,NULL,NULL),
(20,43,'cm','<area-id>',1,0,0,'Area ID',NULL,NULL,NULL,NULL),
(21,44,'cm','<group-name>',1,0,0,'Group name',NULL,NULL,NULL,NULL),
(22,45,'cm','<group-name>',1,0,0,'Group name',NULL,NULL,NULL,NULL),
(23,46,'cm','all',0,1,0,'All interfaces',NULL,NULL,NULL,NULL),
(24,46,'cm','<interface-name>',0,1,0,'Interface name',NULL,NULL,NULL,NULL),
(25,47,'cm','all',0,1,0,'All interfaces',NULL,NULL,NULL,NULL),
(26,47,'cm','<interface-name>',0,1,0,'Interface name',NULL,NULL,NULL,NULL),
(27,48,'cm','<destination-prefix>',1,0,0,'Destination prefix',NULL,NULL,NULL,NULL),
(28,51,'cm','term',1,0,1,'Policy term',NULL,NULL,NULL,NULL),
(29,55,'cm','<encrypted-password>',0,1,0,'Password','encrypted-password',NULL,NULL,NULL),
(30,56,'cm','<logical_unit_number>',1,0,0,'Logical unit number',NULL,NULL,NULL,NULL),
(31,57,'cm','<text>',0,1,0,'Description text','description',NULL,NULL,NULL),
(32,59,'cm','<speed>',0,1,0,'Link speed','speed',NULL,NULL,NULL),
(33,60,'cm','up',1,1,0,'Link up hold time',NULL,NULL,NULL,NULL),
(34,61,'cm','<link_mode>',0,1,0,'Link mode','link-mode',NULL,NULL,NULL),
(35,62,'cm','<logical_unit_vlanid>',1,0,0,'VLAN id',NULL,NULL,NULL,NULL),
(36,63,'cm','<bridge_priority>',0,1,0,'Bridge priority',NULL,NULL,NULL,NULL),
(37,64,'cm','<forward_delay>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(38,65,'cm','<hello_time>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(39,66,'cm','<max_age>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(40,68,'cm','all',1,0,0,'All interfaces',NULL,NULL,NULL,NULL),
(41,68,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL),
(42,69,'cm','<vlanid-name-all>',1,0,0,'VLAN id, VLAN name or all',NULL,NULL,NULL,NULL),
(43,70,'cm','<vlan_id>',0,1,0,'VLAN id',NULL,NULL,NULL,NULL),
(44,71,'cm','<text>',0,1,0,'Description text',NULL,NULL,NULL,NULL),
(45,72,'cm','<vlan.logical-interface-number>',0,1,0,'vlan.N',NULL,NULL,NULL,NULL),
(46,73,'cm','<aging_time_seconds>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(47,74,'cm','<vlan-name>',0,1,0,'VLAN name',NULL,NULL,NULL,NULL),
(48,75,'cm','<vlan-id-low-vlan-id-high>',0,1,0,'low-high',NULL,NULL,NULL,NULL),
(49,76,'cm','maximum-power',1,1,0,'Maximum power',NULL,NULL,NULL,NULL),
(50,76,'cm','priority',1,1,0,'Power priority',NULL,NULL,NULL,NULL),
(51,76,'cm','disable',0,1,0,'Disable PoE',NULL,NULL,NULL,NULL),
(52,77,'cm','maximum-power',1,1,0,'Maximum power',NULL,NULL,NULL,NULL),
(53,77,'cm','priority',1,1,0,'Power priority',NULL,NULL,NULL,NULL),
(54,77,'cm','disable',0,1,0,'Disable PoE',NULL,NULL,NULL,NULL),
(55,83,'cm','<encrypted-password>',0,1,0,'Password','encrypted-password',NULL,NULL,NULL);
INSERT INTO commands5 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','3',1,1,1,'PIC slot number',NULL,NULL,NULL,NULL),
(2,8,'om','<vlan_id>',0,1,0,'VLAN id (1 or existing)',NULL,NULL,NULL,NULL),
(3,10,'cm','family',1,0,1,'Protocol family',NULL,NULL,NULL,NULL),
(4,10,'cm','bandwidth',1,1,0,'Logical interface bandwidth',NULL,NULL,NULL,NULL),
(5,10,'cm','description',1,1,0,'Text description of logical unit',NULL,NULL,NULL,NULL),
(6,13,'cm','<holdtime_milliseconds>',1,1,0,'Hold time in milliseconds',NULL,NULL,NULL,NULL),
(7,16,'cm','<clock-rate>',0,1,0,'Clock rate','clock-rate',NULL,NULL,NULL),
(8,17,'cm','<interval>',0,1,0,'Interval in seconds','interval',NULL,NULL,NULL),
(9,18,'cm','<down-count>',0,1,0,'Count','down-count',NULL,NULL,NULL),
(10,19,'cm','<up-count>',0,1,0,'Count','up-count',NULL,NULL,NULL),
(11,20,'cm','interface',1,0,1,'Include an interface in this area',NULL,NULL,NULL,NULL),
(12,20,'cm','stub',1,1,0,'Configure a stub area',NULL,NULL,NULL,NULL),
(13,20,'cm','virtual-link',1,1,0,'Virtual link to the backbone',NULL,NULL,NULL,NULL),
(14,21,'cm','export',1,1,0,'Export policy',NULL,NULL,NULL,NULL),
(15,21,'cm','neighbor',1,0,1,'Configure a neighbor',NULL,NULL,NULL,NULL),
(16,22,'cm','type',1,1,0,'Type of peer group',NULL,NULL,NULL,NULL),
(17,22,'cm','peer-as',1,1,0,'Autonomous system number of peer',NULL,NULL,NULL,NULL),
(18,22,'cm','hold-time',1,1,0,'Hold time',NULL,NULL,NULL,NULL),
(19,22,'cm','neighbor',1,0,1,'Configure a neighbor',NULL,NULL,NULL,NULL),
(20,27,'cm','next-hop',1,1,0,'Next hop to destination',NULL,NULL,NULL,NULL),
(21,27,'cm','preference',1,1,0,'Preference value',NULL,NULL,NULL,NULL),
(22,28,'cm','<term-name>',1,0,0,'Term name',NULL,NULL,NULL,NULL),
(23,30,'cm','family',1,0,1,'Protocol family',NULL,NULL,NULL,NULL),
(24,33,'cm','<holdtime_milliseconds>',1,1,0,'Hold time in milliseconds',NULL,NULL,NULL,NULL),
(25,35,'cm','family',1,0,1,'Protocol family',NULL,NULL,NULL,NULL),
(26,40,'cm','edge',0,1,0,'Port is an edge port',NULL,NULL,NULL,NULL),
(27,40,'cm','no-root-port',0,1,0,'Do not allow port to become root',NULL,NULL,NULL,NULL),
(28,40,'cm','mode',1,1,0,'Interface mode',NULL,NULL,NULL,NULL),
(29,40,'cm','priority',1,1,0,'Interface priority',NULL,NULL,NULL,NULL),
(30,41,'cm','edge',0,1,0,'Port is an edge port',NULL,NULL,NULL,NULL),
(31,41,'cm','no-root-port',0,1,0,'Do not allow port to become root',NULL,NULL,NULL,NULL),
(32,41,'cm','mode',1,1,0,'Interface mode',NULL,NULL,NULL,NULL),
(33,41,'cm','priority',1,1,0,'Interface priority',NULL,NULL,NULL,NULL),
(34,42,'cm','bridge-priority',1,1,0,'Priority of the bridge',NULL,NULL,NULL,NULL),
(35,42,'cm','hello-time',1,1,0,'Time interval between hello BPDUs',NULL,NULL,NULL,NULL),
(36,42,'cm','forward-delay',1,1,0,'Time spent in listening or learning state',NULL,NULL,NULL,NULL),
(37,42,'cm','max-age',1,1,0,'Maximum age of received BPDUs',NULL,NULL,NULL,NULL),
(38,42,'cm','interface',1,0,1,'Interface options',NULL,NULL,NULL,NULL),
(39,49,'cm','<maxpower_watts>',0,1,0,'Watts',NULL,NULL,NULL,NULL),
(40,50,'cm','<poe_priority>',0,1,0,'low or high',NULL,NULL,NULL,NULL),
(41,52,'cm','<maxpower_watts>',0,1,0,'Watts',NULL,NULL,NULL,NULL),
(42,53,'cm','<poe_priority>',0,1,0,'low or high',NULL,NULL,NULL,NULL);
INSERT INTO commands6 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','fpc-slot',1,1,1,'FPC slot',NULL,NULL,NULL,NULL),
(2,3,'cm','<protocol-family>',1,0,0,'IPv4 parameters (inet)',NULL,NULL,NULL,NULL),
(3,3,'cm','mpls',0,1,0,'MPLS parameters',NULL,NULL,NULL,NULL),
(4,4,'cm','<rate>',0,1,0,'Bandwidth','bandwidth',NULL,NULL,NULL),
(5,5,'cm','<text>',0,1,0,'Description text','description',NULL,NULL,NULL),
(6,6,'cm','down',1,1,0,'Link down hold time',NULL,NULL,NULL,NULL),
(7,11,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL),
(8,12,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(9,12,'cm','no-summaries',0,1,0,'Don''t flood summary LSAs into stub area',NULL,NULL,NULL,NULL),
(10,13,'cm','neighbor-id',1,1,0,'Router ID of virtual neighbor',NULL,NULL,NULL,NULL),
(11,14,'cm','<policy-names>',0,1,0,'Policy name or [list]',NULL,NULL,NULL,NULL),
(12,15,'cm','<neighbor-name>',1,0,0,'Neighbor interface name',NULL,NULL,NULL,NULL),
(13,16,'cm','<type-name>',0,1,0,'internal or external',NULL,NULL,NULL,NULL),
(14,17,'cm','<Aut_Sysnum>',0,1,0,'AS number',NULL,NULL,NULL,NULL),
(15,18,'cm','<bgp-holdtime>',0,1,0,'Hold time in seconds',NULL,NULL,NULL,NULL),
(16,19,'cm','<nexthop_address>',1,0,0,'Neighbor address',NULL,NULL,NULL,NULL),
(17,20,'cm','<nexthop_address>',0,1,0,'Next-hop address',NULL,NULL,NULL,NULL),
(18,21,'cm','<preference>',0,1,0,'Preference',NULL,NULL,NULL,NULL),
(19,22,'cm','from',1,0,0,'Conditions to match the source of a route',NULL,NULL,NULL,NULL),
(20,22,'cm','to',1,0,0,'Conditions to match the destination of a route',NULL,NULL,NULL,NULL),
(21,22,'cm','then',1,0,0,'Actions to take if conditions match',NULL,NULL,NULL,NULL),
(22,23,'cm','<family_name>',1,0,0,'Ethernet switching parameters (ethernet-switching)',NULL,NULL,NULL,NULL),
(23,23,'cm','<protocol-family>',1,0,0,'IPv4 parameters (inet)',NULL,NULL,NULL,NULL),
(24,24,'cm','down',1,1,0,'Link down hold time',NULL,NULL,NULL,NULL),
(25,25,'cm','<protocol-family>',1,0,0,'IPv4 parameters (inet)',NULL,NULL,NULL,NULL),
(26,28,'cm','<stp-mode>',0,1,0,'Link type',NULL,NULL,NULL,NULL),
(27,29,'cm','<stpinterface_priority>',0,1,0,'Port priority',NULL,NULL,NULL,NULL),
(28,32,'cm','<stp-mode>',0,1,0,'Link type',NULL,NULL,NULL,NULL),
(29,33,'cm','<stpinterface_priority>',0,1,0,'Port priority',NULL,NULL,NULL,NULL),
(30,34,'cm','<bridge_priority>',0,1,0,'Bridge priority',NULL,NULL,NULL,NULL),
(31,35,'cm','<hello_time>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(32,36,'cm','<forward_delay>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(33,37,'cm','<max_age>',0,1,0,'Seconds',NULL,NULL,NULL,NULL),
(34,38,'cm','<interface-name>',1,0,0,'Interface name',NULL,NULL,NULL,NULL);
INSERT INTO commands7 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,1,'om','1',0,1,0,'FPC slot number',NULL,NULL,NULL,NULL),
(2,2,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(3,2,'cm','address',1,1,0,'Interface address',NULL,NULL,NULL,NULL),
(4,6,'cm','<holdtime_milliseconds>',0,1,0,'Hold time in milliseconds',NULL,NULL,NULL,NULL),
(5,7,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(6,7,'cm','hello-interval',1,1,0,'Hello interval',NULL,NULL,NULL,NULL),
(7,7,'cm','dead-interval',1,1,0,'Dead interval',NULL,NULL,NULL,NULL),
(8,7,'cm','metric',1,1,0,'Interface metric',NULL,NULL,NULL,NULL),
(9,7,'cm','neighbor',1,1,0,'NBMA neighbor',NULL,NULL,NULL,NULL),
(10,10,'cm','<router-id>',1,1,0,'Router ID of remote router',NULL,NULL,NULL,NULL),
(11,12,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(12,12,'cm','import',1,1,0,'Import policy',NULL,NULL,NULL,NULL),
(13,16,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(14,16,'cm','peer-as',1,1,0,'Autonomous system number of peer',NULL,NULL,NULL,NULL),
(15,19,'cm','protocol',1,1,0,'Protocol from which route was learned',NULL,NULL,NULL,NULL),
(16,19,'cm','prefix-list',1,1,0,'List of prefixes',NULL,NULL,NULL,NULL),
(17,20,'cm','protocol',1,1,0,'Protocol',NULL,NULL,NULL,NULL),
(18,21,'cm','accept',0,1,0,'Accept a route',NULL,NULL,NULL,NULL),
(19,21,'cm','reject',0,1,0,'Reject a route',NULL,NULL,NULL,NULL),
(20,22,'cm','end_cmd',0,1,0,'',NULL,NULL,NULL,NULL),
(21,22,'cm','port-mode',1,1,0,'Port mode',NULL,NULL,NULL,NULL),
(22,22,'cm','vlan',1,0,0,'VLAN membership',NULL,NULL,NULL,NULL),
(23,23,'cm','address',1,1,0,'Interface address',NULL,NULL,NULL,NULL),
(24,24,'cm','<holdtime_milliseconds>',0,1,0,'Hold time in milliseconds',NULL,NULL,NULL,NULL),
(25,25,'cm','address',1,1,0,'Interface address',NULL,NULL,NULL,NULL),
(26,34,'cm','bpdu-timeout-action',1,1,0,'Action on BPDU timeout',NULL,NULL,NULL,NULL),
(27,34,'cm','cost',1,1,0,'Cost of the interface',NULL,NULL,NULL,NULL),
(28,34,'cm','disable',0,1,0,'Disable VSTP on interface',NULL,NULL,NULL,NULL),
(29,34,'cm','edge',0,1,0,'Port is an edge port',NULL,NULL,NULL,NULL),
(30,34,'cm','mode',1,1,0,'Interface mode',NULL,NULL,NULL,NULL),
(31,34,'cm','no-root-port',0,1,0,'Do not allow port to become root',NULL,NULL,NULL,NULL),
(32,34,'cm','priority',1,1,0,'Interface priority',NULL,NULL,NULL,NULL);
INSERT INTO commands8 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,3,'cm','<address>',0,1,0,'Interface address/prefix','address',NULL,NULL,NULL),
(2,6,'cm','<seconds>',0,1,0,'Hello interval in seconds',NULL,NULL,NULL,NULL),
(3,7,'cm','<deadinterval_sec>',0,1,0,'Dead interval in seconds',NULL,NULL,NULL,NULL),
(4,8,'cm','<cost>',0,1,0,'Metric',NULL,NULL,NULL,NULL),
(5,9,'cm','<neighbor_addr>',0,1,0,'Neighbor address',NULL,NULL,NULL,NULL),
(6,10,'cm','transit-area',1,1,0,'Transit area',NULL,NULL,NULL,NULL),
(7,12,'cm','<policy-names>',0,1,0,'Policy name or [list]',NULL,NULL,NULL,NULL),
(8,14,'cm','<Aut_Sysnum>',0,1,0,'AS number',NULL,NULL,NULL,NULL),
(9,15,'cm','<protocol>',0,1,0,'Protocol name',NULL,NULL,NULL,NULL),
(10,16,'cm','<prefixlist-name>',0,1,0,'Prefix list name',NULL,NULL,NULL,NULL),
(11,17,'cm','<protocol>',0,1,0,'Protocol name',NULL,NULL,NULL,NULL),
(12,21,'cm','<port_mode>',0,1,0,'access or trunk','port-mode',NULL,NULL,NULL),
(13,22,'cm','members',1,1,0,'VLAN members',NULL,NULL,NULL,NULL),
(14,23,'cm','<address>',0,1,0,'Interface address/prefix','address',NULL,NULL,NULL),
(15,25,'cm','<address>',0,1,0,'Interface address/prefix',NULL,NULL,NULL,NULL),
(16,26,'cm','block',0,1,0,'Block the port',NULL,NULL,NULL,NULL),
(17,26,'cm','log',0,1,0,'Log the event',NULL,NULL,NULL,NULL),
(18,27,'cm','<cost>',0,1,0,'Cost',NULL,NULL,NULL,NULL),
(19,30,'cm','<stp-mode>',0,1,0,'Link type',NULL,NULL,NULL,NULL),
(20,32,'cm','<stpinterface_priority>',0,1,0,'Port priority',NULL,NULL,NULL,NULL);
INSERT INTO commands9 (cmd_index,ref,commandmode,command,nextlevel,leaf_stmt,nextcmd_same_hierarchy,command_desc,routvar1,routvar2,routvar3,routvar4) VALUES
(1,6,'cm','<area-id>',0,1,0,'Transit area ID',NULL,NULL,NULL,NULL),
(2,13,'cm','<vlan_members>',0,1,0,'VLAN name','members',NULL,NULL,NULL);
INSERT INTO configmode_cmds1 (cmd_index,command,command_desc) VALUES
(1,'annotate','Annotate the statement with a comment'),
(2,'commit','Commit current set of changes'),
(3,'delete','Delete everything under this level'),
(4,'edit','Edit a particular level of the configuration hierarchy'),
(5,'exit','Exit from this level'),
(6,'load','Load configuration from ASCII file'),
(7,'quit','Quit from this level'),
(8,'rename','Rename a statement'),
(9,'rollback','Roll back to previous committed configuration'),
(10,'run','Run an operational-mode command'),
(11,'save','Save configuration to ASCII file'),
(12,'set','Set a parameter'),
(13,'show','Show a parameter'),
(14,'top','Exit to top level of configuration'),
(15,'up','Exit one level of configuration');
