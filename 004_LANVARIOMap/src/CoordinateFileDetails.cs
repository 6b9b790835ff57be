/// <summary>
/// Kind of a coordinate file, custom or branch; the next enum gives lookup outcomes: lat/lon found,
/// not found, or no database.
/// </summary>
public enum CoordinateFileType { Custom, Branch }

public enum CoordinateFileStatus { LatLonFound, LatLonNotFound, DatabaseNotFound}
