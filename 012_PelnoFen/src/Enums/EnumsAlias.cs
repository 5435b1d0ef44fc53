// Files that import PelnoFen write Enums.Unit, Enums.NSVLayers and so on; this lets Enums name the
// PelnoFen.Enums namespace in every file of the assembly.
global using Enums = PelnoFen.Enums;
