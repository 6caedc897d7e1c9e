/*
 * Holds a named group of systems, created either from a data row or from a name alone. Properties
 * write through SetField, and Identity returns the group's GUID, so assigning a new GUID also
 * changes the identity. Contains tests membership either by the system object or by a GUID string.
 */
using System;
using System.Data;
using System.Linq;

namespace DorsaTia {
/*
  These are pointers to the systems whose data is to be shared with each other, and are to be considered part of a community.
 */

 [Serializable]
 public class DataservSystemGroup : PropertyNotifier {

	string sGroupName;
	string sGUID;
	DataRow dr;
	NotifiableCollection<DataservSystem> cSystems = new NotifiableCollection<DataservSystem>();

	public override string Identity => this.GUID;

	public DataservSystemGroup(DataRow dr, NotifiableCollection<DataservSystem> stations) {

	 this.dr = dr;
	 this.sGUID = (string) dr[nameof(GUID)];
	 sGroupName = (string) dr[nameof(GroupName)];

	 // Finds this group's members by filtering the DataSet's System table on the row's GROUP_Id,
	 // then resolves each one through the stations collection using its GUID string.
	 foreach (DataRow drSystem in dr.Table.DataSet.Tables["System"].Select($"GROUP_Id={dr["GROUP_Id"]?.ToString()}")) {
		cSystems.Add(stations[(string) drSystem["GUID"]]);
	 }

	}

	public DataservSystemGroup(string sGroupName) {
	 this.sGroupName = sGroupName;
	 sGUID = Guid.NewGuid().ToString();
	}

	public string GroupName { get => sGroupName; set => SetField(ref sGroupName, value); }
	public string GUID { get => sGUID; set => SetField(ref sGUID, value); }
	public DataRow DataRow { get => dr; set => SetField(ref dr, value); }
	public NotifiableCollection<DataservSystem> Systems { get => cSystems; set => SetField(ref cSystems, value); }

	public virtual bool Contains(DataservSystem sys) {
	 return cSystems.Cast<DataservSystem>().Any(system => sys == system);
	}

	public virtual bool Contains(string sGUID) {
	 return cSystems.Cast<DataservSystem>().Any(system => system.GUID == sGUID);
	}

 }

}
