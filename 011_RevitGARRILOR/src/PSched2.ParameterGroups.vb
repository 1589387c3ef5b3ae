Imports System.Data.OleDb
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports Autodesk.Revit

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a group name typed in the dialog to a built-in parameter group. It tries a few fixed
    ''' aliases first, then the enum member names. A name that matches nothing returns INVALID
    ''' rather than raising. A Nothing argument throws at the first ToLower call, because nothing
    ''' checks for it before that. An empty string reaches the Select as "PG", which no label
    ''' equals, so it also gives INVALID.
    ''' </summary>
    Private Function ReturnParameterGroupFromName(TempParamGroupName As String) As BuiltInParameterGroup
        ' The aliases are tested in this order before any enum lookup, and each branch lower-cases
        ' or upper-cases the input again. Casing follows the current culture, so under a culture
        ' such as Turkish, "DIMENSIONS" lower-cases to a dotless form and misses this alias.
        If TempParamGroupName.ToLower = "dimensions" Then
            ' "Dimensions" is not a member name itself. Any casing of it lands here, while
            ' "geometry" reaches the same group through its own Case below.
            Return BuiltInParameterGroup.PG_GEOMETRY
        ElseIf TempParamGroupName.ToLower = "electrical" Then
            ' This alias runs first, so "electrical" never reaches the PG_ELECTRICAL Case below,
            ' even though its stripped key "PGELECTRICAL" would match that label. Typing
            ' "aelectrical" reaches PG_AELECTRICAL through the Select as well.
            Return BuiltInParameterGroup.PG_AELECTRICAL
        ElseIf TempParamGroupName.ToLower = "electrical_engineering" Or TempParamGroupName.ToLower = "electricalengineering" Then
            ' These two spellings are the plain way to reach PG_ELECTRICAL. "electrical
            ' engineering" with a space matches neither alias, gives the key "PGELECTRICAL
            ' ENGINEERING", and falls through to INVALID.
            Return BuiltInParameterGroup.PG_ELECTRICAL
        ElseIf TempParamGroupName.ToUpper = "OTHER" Then
            ' The upper-case comparison makes "other", "Other" and "OTHER" all return here without
            ' reaching the Select.
            Return BuiltInParameterGroup.INVALID
        ElseIf TempParamGroupName.ToUpper = "SET" Then
            ' "set" in any casing maps to the coupler array group. "coupler_array" or
            ' "couplerarray" reach the same value through its Case further down.
            Return BuiltInParameterGroup.PG_COUPLER_ARRAY
        Else
            ' The lookup key is the input upper-cased, prefixed with "PG_" and stripped of every
            ' underscore. Underscores and letter case in the typed name therefore don't matter,
            ' but spaces do. Example: "Identity_Data" becomes "PG_IDENTITY_DATA", then
            ' "PGIDENTITYDATA", the same key that "identitydata" gives. A name typed with its own
            ' prefix, such as "PG_DATA", becomes "PGPGDATA" and falls through to INVALID. Leading
            ' or trailing spaces are kept and also prevent a match.
            Select Case ("PG_" & TempParamGroupName.ToUpper).Replace("_", "")
                ' Each label is built the same way as the key: the enum member name, upper-cased,
                ' with underscores removed. Labels are evaluated in order on every call until one
                ' matches, and the first match returns. If two member names differed only by
                ' underscores, they would give equal labels and only the earlier Case could be
                ' reached. Accepted spellings follow the member names of the referenced Revit API.
                ' A member renamed there changes what users can type, and a removed one stops the
                ' build.
                Case BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES.ToString.ToUpper.Replace("_", "")
                    ' Example: "adsk_model_properties" upper-cases to "PG_ADSK_MODEL_PROPERTIES",
                    ' strips to "PGADSKMODELPROPERTIES", equals this label, and returns here.
                    Return BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES
                ' "aelectrical" and "a_electrical" both give the key "PGAELECTRICAL" and match
                ' here. That is the same value the "electrical" alias returns.
                Case BuiltInParameterGroup.PG_AELECTRICAL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_AELECTRICAL
                Case BuiltInParameterGroup.PG_ANALYSIS_RESULTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ANALYSIS_RESULTS
                Case BuiltInParameterGroup.PG_ANALYTICAL_ALIGNMENT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ANALYTICAL_ALIGNMENT
                Case BuiltInParameterGroup.PG_ANALYTICAL_MODEL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ANALYTICAL_MODEL
                Case BuiltInParameterGroup.PG_ANALYTICAL_PROPERTIES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ANALYTICAL_PROPERTIES
                Case BuiltInParameterGroup.PG_AREA.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_AREA
                ' Select Case compares whole strings. The shorter key "PGCONCEPTUALENERGYDATA"
                ' therefore does not capture the building-services name below, which still reaches
                ' its own Case with its longer key.
                Case BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA
                Case BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES
                Case BuiltInParameterGroup.PG_CONSTRAINTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONSTRAINTS
                Case BuiltInParameterGroup.PG_CONSTRUCTION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONSTRUCTION
                ' Underscores in the input are free. "continuous_rail_begin_bottom_extension" and
                ' "continuousrailbeginbottomextension" both give
                ' "PGCONTINUOUSRAILBEGINBOTTOMEXTENSION" and match here.
                Case BuiltInParameterGroup.PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION
                Case BuiltInParameterGroup.PG_CONTINUOUSRAIL_END_TOP_EXTENSION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_CONTINUOUSRAIL_END_TOP_EXTENSION
                Case BuiltInParameterGroup.PG_DATA.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_DATA
                Case BuiltInParameterGroup.PG_DISPLAY.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_DISPLAY
                ' The "electrical" alias is tested before the Select. This Case is reached only by
                ' inputs that do not lower-case to "electrical" but strip to the same key, such as
                ' "_electrical" or "elec_trical".
                Case BuiltInParameterGroup.PG_ELECTRICAL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ELECTRICAL
                Case BuiltInParameterGroup.PG_ELECTRICAL_CIRCUITING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ELECTRICAL_CIRCUITING
                Case BuiltInParameterGroup.PG_ELECTRICAL_LIGHTING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ELECTRICAL_LIGHTING
                Case BuiltInParameterGroup.PG_ELECTRICAL_LOADS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ELECTRICAL_LOADS
                ' "energy_analysis" matches only this label. The three longer energy-analysis keys
                ' that follow need their full names, such as "energy_analysis_detailed_model".
                Case BuiltInParameterGroup.PG_ENERGY_ANALYSIS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS
                Case BuiltInParameterGroup.PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL
                Case BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS
                Case BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_MODEL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_MODEL
                Case BuiltInParameterGroup.PG_FIRE_PROTECTION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_FIRE_PROTECTION
                Case BuiltInParameterGroup.PG_FITTING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_FITTING
                Case BuiltInParameterGroup.PG_FLEXIBLE.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_FLEXIBLE
                Case BuiltInParameterGroup.PG_GENERAL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_GENERAL
                ' Reached by "geometry" in any casing. "dimensions" returns this same group
                ' earlier through its alias.
                Case BuiltInParameterGroup.PG_GEOMETRY.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_GEOMETRY
                Case BuiltInParameterGroup.PG_GRAPHICS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_GRAPHICS
                Case BuiltInParameterGroup.PG_GREEN_BUILDING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_GREEN_BUILDING
                Case BuiltInParameterGroup.PG_IDENTITY_DATA.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_IDENTITY_DATA
                Case BuiltInParameterGroup.PG_IFC.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_IFC
                Case BuiltInParameterGroup.PG_INSULATION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_INSULATION
                Case BuiltInParameterGroup.PG_LENGTH.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_LENGTH
                Case BuiltInParameterGroup.PG_LIGHT_PHOTOMETRICS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_LIGHT_PHOTOMETRICS
                Case BuiltInParameterGroup.PG_LINING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_LINING
                Case BuiltInParameterGroup.PG_MATERIALS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_MATERIALS
                ' "mechanical" matches only this label. The airflow and loads groups below need
                ' their suffixes, for example "mechanical_airflow" giving "PGMECHANICALAIRFLOW".
                Case BuiltInParameterGroup.PG_MECHANICAL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_MECHANICAL
                Case BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW
                Case BuiltInParameterGroup.PG_MECHANICAL_LOADS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_MECHANICAL_LOADS
                Case BuiltInParameterGroup.PG_NODES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_NODES
                Case BuiltInParameterGroup.PG_OVERALL_LEGEND.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_OVERALL_LEGEND
                ' "pattern" returns here. "pattern_application" gives the longer key
                ' "PGPATTERNAPPLICATION" and matches the next Case.
                Case BuiltInParameterGroup.PG_PATTERN.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PATTERN
                Case BuiltInParameterGroup.PG_PATTERN_APPLICATION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PATTERN_APPLICATION
                Case BuiltInParameterGroup.PG_PHASING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PHASING
                Case BuiltInParameterGroup.PG_PLUMBING.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PLUMBING
                Case BuiltInParameterGroup.PG_PROFILE.ToString.ToUpper.Replace("_", "")
                    ' Plain "profile" gives "PGPROFILE" and returns here. The numbered variants
                    ' have their own distinct keys.
                    Return BuiltInParameterGroup.PG_PROFILE
                ' "profile1" and "profile_1" both give "PGPROFILE1" and land here; "profile 1"
                ' does not.
                Case BuiltInParameterGroup.PG_PROFILE_1.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PROFILE_1
                ' "profile2" and "profile_2" both give "PGPROFILE2" and match here.
                Case BuiltInParameterGroup.PG_PROFILE_2.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PROFILE_2
                ' Long railing names must be typed in full. "railing_system_family_top_rail"
                ' works, while a partial name such as "top_rail" gives "PGTOPRAIL" and returns
                ' INVALID.
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_HANDRAILS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_HANDRAILS
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_TOP_RAIL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_TOP_RAIL
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_POSTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_POSTS
                ' Single-letter segments survive stripping. "railing_system_segment_u_grid"
                ' becomes "PGRAILINGSYSTEMSEGMENTUGRID", and the V grid differs only by that one
                ' letter.
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_U_GRID.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_U_GRID
                Case BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_V_GRID.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_V_GRID
                ' "rebar_array" gives "PGREBARARRAY". The layers group needs "rebar_system_layers"
                ' instead.
                Case BuiltInParameterGroup.PG_REBAR_ARRAY.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_REBAR_ARRAY
                Case BuiltInParameterGroup.PG_REBAR_SYSTEM_LAYERS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_REBAR_SYSTEM_LAYERS
                Case BuiltInParameterGroup.PG_ROTATION_ABOUT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ROTATION_ABOUT
                Case BuiltInParameterGroup.PG_ROUTE_ANALYSIS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_ROUTE_ANALYSIS
                Case BuiltInParameterGroup.PG_SLAB_SHAPE_EDIT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_SLAB_SHAPE_EDIT
                Case BuiltInParameterGroup.PG_SPLIT_PROFILE_DIMENSIONS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_SPLIT_PROFILE_DIMENSIONS
                ' The singular STAIR groups and the plural STAIRS groups have separate keys.
                ' "stair_treads" gives "PGSTAIRTREADS" and matches the treads Case below.
                ' "stairs_treads" gives "PGSTAIRSTREADS", which matches no label and returns
                ' INVALID.
                Case BuiltInParameterGroup.PG_STAIR_RISERS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIR_RISERS
                Case BuiltInParameterGroup.PG_STAIR_STRINGERS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIR_STRINGERS
                Case BuiltInParameterGroup.PG_STAIR_TREADS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIR_TREADS
                Case BuiltInParameterGroup.PG_STAIRS_CALCULATOR_RULES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIRS_CALCULATOR_RULES
                Case BuiltInParameterGroup.PG_STAIRS_OPEN_END_CONNECTION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIRS_OPEN_END_CONNECTION
                Case BuiltInParameterGroup.PG_STAIRS_SUPPORTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIRS_SUPPORTS
                ' The combined group needs both words in the plural form, as in
                ' "stairs_treads_risers" giving "PGSTAIRSTREADSRISERS".
                Case BuiltInParameterGroup.PG_STAIRS_TREADS_RISERS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIRS_TREADS_RISERS
                Case BuiltInParameterGroup.PG_STAIRS_WINDERS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STAIRS_WINDERS
                ' "structural" matches here, and "structural_analysis" matches the next Case.
                ' Whole-string equality keeps them apart.
                Case BuiltInParameterGroup.PG_STRUCTURAL.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STRUCTURAL
                Case BuiltInParameterGroup.PG_STRUCTURAL_ANALYSIS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_STRUCTURAL_ANALYSIS
                Case BuiltInParameterGroup.PG_SUPPORT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_SUPPORT
                ' "system_type_rise_drop" and "systemtyperisedrop" both give
                ' "PGSYSTEMTYPERISEDROP" and match here.
                Case BuiltInParameterGroup.PG_SYSTEMTYPE_RISEDROP.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_SYSTEMTYPE_RISEDROP
                ' The accepted key follows this member's spelling as it stands. "termintation"
                ' gives "PGTERMINTATION" and matches, while "termination" gives "PGTERMINATION"
                ' and returns INVALID.
                Case BuiltInParameterGroup.PG_TERMINTATION.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TERMINTATION
                Case BuiltInParameterGroup.PG_TEXT.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TEXT
                Case BuiltInParameterGroup.PG_TITLE.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TITLE
                Case BuiltInParameterGroup.PG_TRANSLATION_IN.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TRANSLATION_IN
                ' The four truss groups are told apart only by their trailing words, for example
                ' "truss_family_top_chord" giving "PGTRUSSFAMILYTOPCHORD".
                Case BuiltInParameterGroup.PG_TRUSS_FAMILY_BOTTOM_CHORD.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TRUSS_FAMILY_BOTTOM_CHORD
                Case BuiltInParameterGroup.PG_TRUSS_FAMILY_DIAG_WEB.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TRUSS_FAMILY_DIAG_WEB
                Case BuiltInParameterGroup.PG_TRUSS_FAMILY_TOP_CHORD.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TRUSS_FAMILY_TOP_CHORD
                Case BuiltInParameterGroup.PG_TRUSS_FAMILY_VERT_WEB.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_TRUSS_FAMILY_VERT_WEB
                ' "view_camera" and "view_extents" reach separate groups. "view" alone gives
                ' "PGVIEW" and returns INVALID.
                Case BuiltInParameterGroup.PG_VIEW_CAMERA.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_VIEW_CAMERA
                Case BuiltInParameterGroup.PG_VIEW_EXTENTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_VIEW_EXTENTS
                Case BuiltInParameterGroup.PG_VISIBILITY.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_VISIBILITY
                ' This value is also returned by the "set" alias, so two different inputs map to
                ' the same group.
                Case BuiltInParameterGroup.PG_COUPLER_ARRAY.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_COUPLER_ARRAY
                Case BuiltInParameterGroup.PG_FORCES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_FORCES
                Case BuiltInParameterGroup.PG_MOMENTS.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_MOMENTS
                ' "primary_end" and "primaryend" match here. "primary end" keeps its space in the
                ' key and falls through to INVALID, and "secondary_end" behaves the same way.
                Case BuiltInParameterGroup.PG_PRIMARY_END.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_PRIMARY_END
                ' "releases_member_forces" matches here. "forces" alone matches the earlier forces
                ' Case instead, because equality is exact.
                Case BuiltInParameterGroup.PG_RELEASES_MEMBER_FORCES.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_RELEASES_MEMBER_FORCES
                Case BuiltInParameterGroup.PG_SECONDARY_END.ToString.ToUpper.Replace("_", "")
                    Return BuiltInParameterGroup.PG_SECONDARY_END
                ' INVALID comes back both for unknown names and for the explicit "OTHER" alias, so
                ' a caller receiving it cannot tell which case happened.
                Case Else
                    ' Example: "identity data" gives the key "PGIDENTITY DATA". The space stops it
                    ' from equalling "PGIDENTITYDATA", so the input ends here.
                    Return BuiltInParameterGroup.INVALID

            End Select
        End If
    End Function

End Class
